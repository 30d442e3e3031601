' Holds four integer leg values (A1, A2, B1, B2) and an operator from the interface's
' enuLegOperator enum, behind IOptionSearchEquivalency. FromBinary and ToBinary exchange an
' 18-byte record: the four legs as Int32, then the operator as Int16. The two must keep that order
' in step. CompareTo orders two instances by LegA1, LegA2, LegB1, LegB2 and then the operator, and
' getters log failures through the modOTError filter.
Option Explicit On

Imports System.IO
Imports System.Runtime.InteropServices
Imports DravoNo

Public Class COptionSearchEquivalency
    Implements IOptionSearchEquivalency


#Region "Data"

    Private mnLegA1 As Integer
    Private mnLegA2 As Integer
    Private mnLegB1 As Integer
    Private mnLegB2 As Integer
    ''' <summary>
    ''' Stored as the enum but written as Int16, so its value must fit the Int16 range for ToBinary
    ''' to succeed.
    ''' </summary>
    Private mnLegOperator As IOptionSearchEquivalency.enuLegOperator

#End Region


#Region "IUnknownVB6 Interface"

    Private Sub FromBinary(ByVal oReader As BinaryReader) _
    Implements IOptionSearchEquivalency.FromBinary

        mnLegA1 = oReader.ReadInt32()
        mnLegA2 = oReader.ReadInt32()
        mnLegB1 = oReader.ReadInt32()
        mnLegB2 = oReader.ReadInt32()

        ' The Int16 that is read is converted into the enum field. No check limits it to the
        ' enum's named members.
        mnLegOperator = oReader.ReadInt16()

    End Sub

    ''' <summary>Writes what FromBinary reads: the four legs as Int32, then the operator as Int16.</summary>
    Private Sub ToBinary(ByVal oWriter As BinaryWriter) _
    Implements IOptionSearchEquivalency.ToBinary

        oWriter.Write(mnLegA1)
        oWriter.Write(mnLegA2)
        oWriter.Write(mnLegB1)
        oWriter.Write(mnLegB2)
        ' CShort raises OverflowException if the operator's value lies outside -32768 to 32767,
        ' after the four legs are already written to the stream.
        oWriter.Write(CShort(mnLegOperator))

    End Sub

#End Region


#Region "IOptionSearchEquivalency Interface"

    ''' <summary>
    ''' Uses the same argument-first direction as the distance class: with argument LegA1 2 and this
    ''' LegA1 7, the result is negative. Legs are checked in the order they are stored, and the
    ''' operator comes last.
    ''' </summary>
    Public Function CompareTo(ByVal oEquivalency As IOptionSearchEquivalency) As Integer _
    Implements IOptionSearchEquivalency.CompareTo

        Dim sSource As String = String.Empty

        Try

            Dim nComp As Integer = oEquivalency.LegA1.CompareTo(mnLegA1)
            If nComp <> 0 Then Return nComp

            nComp = oEquivalency.LegA2.CompareTo(mnLegA2)
            If nComp <> 0 Then Return nComp

            nComp = oEquivalency.LegB1.CompareTo(mnLegB1)
            If nComp <> 0 Then Return nComp

            nComp = oEquivalency.LegB2.CompareTo(mnLegB2)
            If nComp <> 0 Then Return nComp

            ' LegOperator.CompareTo takes an Object, so mnLegOperator is boxed. The enum
            ' comparison then goes by the underlying numeric values, which makes the operator the
            ' final tie-breaker.
            nComp = oEquivalency.LegOperator.CompareTo(mnLegOperator)
            Return nComp

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sSource)
            ' If this handler runs, the function ends without a Return and gives 0, the same value
            ' as a full match.
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sSource, False)
        End Try

    End Function

    ''' <summary>
    ''' The getter wraps a plain field read in the logging Try; the setter takes any integer as
    ''' given.
    ''' </summary>
    Public Property LegA1() As Integer _
    Implements IOptionSearchEquivalency.LegA1

        Get
            Dim sSource As String = String.Empty

            Try
                Return mnLegA1
            Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sSource)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sSource, False)
            End Try
        End Get

        Set(ByVal nLegA1 As Integer)
            mnLegA1 = nLegA1
        End Set

    End Property

    Public Property LegA2() As Integer _
    Implements IOptionSearchEquivalency.LegA2

        Get
            Dim sSource As String = String.Empty

            Try
                Return mnLegA2

            Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sSource)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sSource, False)
            End Try
        End Get

        Set(ByVal nLegA2 As Integer)
            mnLegA2 = nLegA2
        End Set

    End Property

    Public Property LegB1() As Integer _
    Implements IOptionSearchEquivalency.LegB1

        Get
            Dim sSource As String = String.Empty

            Try
                Return mnLegB1
            Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sSource)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sSource, False)
            End Try
        End Get

        Set(ByVal nLegB1 As Integer)
            mnLegB1 = nLegB1
        End Set

    End Property

    Public Property LegB2() As Integer _
    Implements IOptionSearchEquivalency.LegB2

        Get
            Dim sSource As String = String.Empty

            Try
                Return mnLegB2

            Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sSource)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sSource, False)
            End Try
        End Get

        Set(ByVal nLegB2 As Integer)
            mnLegB2 = nLegB2
        End Set

    End Property

    ''' <summary>
    ''' The setter accepts any enuLegOperator value, including unnamed ones, and that value later
    ''' bounds what ToBinary can write.
    ''' </summary>
    Public Property LegOperator() As IOptionSearchEquivalency.enuLegOperator _
    Implements IOptionSearchEquivalency.LegOperator

        Get
            Dim sSource As String = String.Empty

            Try
                Return mnLegOperator
            Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sSource)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sSource, False)
            End Try
        End Get

        Set(ByVal nLegOperator As IOptionSearchEquivalency.enuLegOperator)
            mnLegOperator = nLegOperator
        End Set

    End Property

#End Region

End Class
