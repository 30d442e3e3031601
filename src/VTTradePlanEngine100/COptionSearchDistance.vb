' Holds six integer search bounds behind the IOptionSearchDistance interface: two leg values, a
' minimum and maximum strike distance, and a minimum and maximum expiration distance. ToBinary and
' FromBinary turn this state into and out of a fixed 24-byte record of six Int32 values in field
' order. The two must keep the same order for saved data to round-trip. CompareTo orders two
' instances field by field, and each getter routes failures through the modOTError filter and
' logger.
Option Explicit On

Imports System.IO
Imports System.Runtime.InteropServices
Imports DravoNo

Public Class COptionSearchDistance
    Implements IOptionSearchDistance


#Region "Data"

    ''' <summary>
    ''' Fields default to 0, so a fresh instance writes 24 zero bytes and compares equal to another
    ''' fresh one.
    ''' </summary>
    Private mnLeg1 As Integer
    Private mnLeg2 As Integer
    Private mnMinStrikeDistance As Integer
    Private mnMaxStrikeDistance As Integer
    Private mnMinExpirationDistance As Integer
    Private mnMaxExpirationDistance As Integer

#End Region


#Region "IUnknownVB6 Interface"

    ''' <summary>
    ''' Writes the six fields as little-endian Int32 values, 4 bytes each, in declaration order.
    ''' FromBinary reads them back in the same order, so moving or adding a field here without the
    ''' same change there shifts every later value.
    ''' </summary>
    Private Sub ToBinary(ByVal oWriter As BinaryWriter) _
    Implements IOptionSearchDistance.ToBinary

        oWriter.Write(mnLeg1)
        oWriter.Write(mnLeg2)
        oWriter.Write(mnMinStrikeDistance)
        oWriter.Write(mnMaxStrikeDistance)
        oWriter.Write(mnMinExpirationDistance)
        oWriter.Write(mnMaxExpirationDistance)

    End Sub

    ''' <summary>
    ''' Reads 24 bytes. A shorter stream makes ReadInt32 raise EndOfStreamException partway, and the
    ''' fields already read keep their new values.
    ''' </summary>
    Private Sub FromBinary(ByVal oReader As BinaryReader) _
    Implements IOptionSearchDistance.FromBinary

        mnLeg1 = oReader.ReadInt32()
        mnLeg2 = oReader.ReadInt32()
        mnMinStrikeDistance = oReader.ReadInt32()
        mnMaxStrikeDistance = oReader.ReadInt32()
        mnMinExpirationDistance = oReader.ReadInt32()
        mnMaxExpirationDistance = oReader.ReadInt32()

    End Sub

#End Region


#Region "IOptionSearchDistance Interface"

    ''' <summary>
    ''' Compares the argument's value to this instance's, so the sign follows the argument. With
    ''' argument Leg1 3 and this Leg1 5, 3.CompareTo(5) gives -1 and the later fields are not
    ''' examined. The tie-break order is Leg1, Leg2, MinStrikeDistance, MinExpirationDistance,
    ''' MaxStrikeDistance, MaxExpirationDistance, which differs from the field and binary order.
    ''' </summary>
    Public Function CompareTo(ByVal oDistance As IOptionSearchDistance) As Integer _
    Implements IOptionSearchDistance.CompareTo

        Dim sSource As String = String.Empty

        Try

            Dim nComp As Integer = oDistance.Leg1.CompareTo(mnLeg1)
            If nComp <> 0 Then Return nComp

            nComp = oDistance.Leg2.CompareTo(mnLeg2)
            If nComp <> 0 Then Return nComp

            nComp = oDistance.MinStrikeDistance.CompareTo(mnMinStrikeDistance)
            If nComp <> 0 Then Return nComp

            nComp = oDistance.MinExpirationDistance.CompareTo(mnMinExpirationDistance)
            If nComp <> 0 Then Return nComp

            nComp = oDistance.MaxStrikeDistance.CompareTo(mnMaxStrikeDistance)
            If nComp <> 0 Then Return nComp

            ' Reached only when the first five fields tie, so this last comparison is the whole
            ' result: 0 when all six match.
            nComp = oDistance.MaxExpirationDistance.CompareTo(mnMaxExpirationDistance)
            Return nComp

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sSource)
            ' Runs only when the filter returns True. After logging, execution leaves the Try
            ' without a Return, so the function yields the Integer default 0, the same value as a
            ' full match.
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sSource, False)
        End Try

    End Function

    ''' <summary>
    ''' Each getter only returns its field, inside a Try whose filter decides whether a failure is
    ''' logged. Setters take any integer as given, so a minimum above its maximum is stored
    ''' unchanged.
    ''' </summary>
    Public Property Leg1() As Integer _
    Implements IOptionSearchDistance.Leg1

        Get
            Dim sSource As String = String.Empty

            Try
                Return mnLeg1
            Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sSource)
                ' sSource, as it stands after the filter call, is appended to the log text after
                ' the managed stack trace under a native exception heading.
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sSource, False)
            End Try
        End Get

        Set(ByVal nLeg1 As Integer)
            mnLeg1 = nLeg1
        End Set

    End Property

    Public Property Leg2() As Integer _
    Implements IOptionSearchDistance.Leg2

        Get
            Dim sSource As String = String.Empty

            Try
                Return mnLeg2

            Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sSource)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sSource, False)
            End Try
        End Get

        Set(ByVal nLeg2 As Integer)
            mnLeg2 = nLeg2
        End Set

    End Property

    Public Property MinStrikeDistance() As Integer _
    Implements IOptionSearchDistance.MinStrikeDistance

        Get
            Dim sSource As String = String.Empty

            Try
                Return mnMinStrikeDistance
            Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sSource)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sSource, False)
            End Try
        End Get

        Set(ByVal nMinStrikeDistance As Integer)
            mnMinStrikeDistance = nMinStrikeDistance
        End Set

    End Property

    Public Property MinExpirationDistance() As Integer _
    Implements IOptionSearchDistance.MinExpirationDistance

        Get
            Dim sSource As String = String.Empty

            Try
                Return mnMinExpirationDistance
            Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sSource)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sSource, False)
            End Try
        End Get

        Set(ByVal nMinExpirationDistance As Integer)
            mnMinExpirationDistance = nMinExpirationDistance
        End Set

    End Property

    Public Property MaxStrikeDistance() As Integer _
    Implements IOptionSearchDistance.MaxStrikeDistance

        Get
            Dim sSource As String = String.Empty

            Try
                Return mnMaxStrikeDistance
            Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sSource)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sSource, False)
            End Try
        End Get

        Set(ByVal nMaxStrikeDistance As Integer)
            mnMaxStrikeDistance = nMaxStrikeDistance
        End Set

    End Property

    Public Property MaxExpirationDistance() As Integer _
    Implements IOptionSearchDistance.MaxExpirationDistance

        Get
            Dim sSource As String = String.Empty

            Try
                Return mnMaxExpirationDistance
            Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sSource)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sSource, False)
            End Try
        End Get

        Set(ByVal nMaxExpirationDistance As Integer)
            mnMaxExpirationDistance = nMaxExpirationDistance
        End Set

    End Property

#End Region

End Class
