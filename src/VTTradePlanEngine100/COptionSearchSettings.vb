' Holds the parameters of an option search: four flags, an objective, four integer offsets, and
' two lists of equivalency and distance entries. It also tracks whether any of them changed.
' Property setters and the two Update methods raise a shared dirty flag only when a new value
' differs from the stored one, and the flag is never set back to False in this class. ToBinary and
' FromBinary write and read the same fields in the same fixed order, so a change to one must be
' mirrored in the other. CompareTo and the Update methods rely on each list element's own
' CompareTo to decide equality.
Option Explicit On
Option Strict On
Imports DravoNo

Public Class COptionSearchSettings
  Implements IOptionSearchSettings

  Private mbSearchOptionSpace As Boolean
  ''' <summary>
  ''' Stored as an enum but serialized as a 32-bit integer, so the enum's numeric values must stay
  ''' stable for saved data to read back correctly.
  ''' </summary>
  Private mnSearchObjective As IOptionSearchSettings.enuOptionSearchObjective
  Private mbHighest As Boolean
  Private mnStrikeMinOffset As Integer
  Private mnStrikeMaxOffset As Integer
  Private mnExpMinOffset As Integer
  Private mnExpMaxOffset As Integer
  Private mbAllowCrossATM As Boolean
  Private mbAllowExpiration As Boolean

  ''' <summary>
  ''' Element order matters, because comparison, update checks and serialization all walk these
  ''' lists by index.
  ''' </summary>
  Private mlistEquivalencies As New List(Of IOptionSearchEquivalency)
  Private mlistDistances As New List(Of IOptionSearchDistance)

  ''' <summary>
  ''' Raised by the setters and Update methods whenever a value actually changes; it is only ever
  ''' raised here, never cleared.
  ''' </summary>
  Private mbDirty As Boolean

  ''' <summary>
  ''' Writes the four booleans and five integers in declaration order, then each list as a count
  ''' followed by its entries. With BinaryWriter a Boolean takes one byte and an Int32 four bytes,
  ''' so the fixed part is 4 + 20 = 24 bytes before the first count. Only exceptions accepted by the
  ''' native-exception filter are logged and swallowed; others reach the caller, and part of the
  ''' record may already be in the stream.
  ''' </summary>
  Public Sub ToBinary(ByVal oWriter As System.IO.BinaryWriter) Implements IOptionSearchSettings.ToBinary
    Dim sError As String = String.Empty
    Try
      oWriter.Write(mbSearchOptionSpace)
      oWriter.Write(CInt(mnSearchObjective))
      oWriter.Write(mbHighest)
      oWriter.Write(mnStrikeMinOffset)
      oWriter.Write(mnStrikeMaxOffset)
      oWriter.Write(mnExpMinOffset)
      oWriter.Write(mnExpMaxOffset)
      oWriter.Write(mbAllowCrossATM)
      oWriter.Write(mbAllowExpiration)
      ' The count comes before the entries so FromBinary knows how many objects to construct; each
      ' entry writes its own fields through its ToBinary.
      oWriter.Write(mlistEquivalencies.Count)
      For nIndex As Integer = 0 To mlistEquivalencies.Count - 1
        mlistEquivalencies(nIndex).ToBinary(oWriter)
      Next nIndex
      oWriter.Write(mlistDistances.Count)
      For nIndex As Integer = 0 To mlistDistances.Count - 1
        mlistDistances(nIndex).ToBinary(oWriter)
      Next nIndex
    Catch ex As System.Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sError)
      ' The filter runs before the stack unwinds; sError is passed to it and then appended to the
      ' logged stack trace.
      modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError)
    End Try
  End Sub

  ''' <summary>
  ''' Reads exactly the layout ToBinary produces. The reads must keep the same order and types, or
  ''' every later field is read from the wrong position. Fields are assigned directly, bypassing the
  ''' setters, so loading does not touch the dirty flag.
  ''' </summary>
  Public Sub FromBinary(ByVal oReader As System.IO.BinaryReader) Implements IOptionSearchSettings.FromBinary
    Dim sError As String = String.Empty
    Try
      mbSearchOptionSpace = oReader.ReadBoolean
      mnSearchObjective = CType(oReader.ReadInt32, IOptionSearchSettings.enuOptionSearchObjective)
      mbHighest = oReader.ReadBoolean
      mnStrikeMinOffset = oReader.ReadInt32
      mnStrikeMaxOffset = oReader.ReadInt32
      mnExpMinOffset = oReader.ReadInt32
      mnExpMaxOffset = oReader.ReadInt32
      mbAllowCrossATM = oReader.ReadBoolean
      mbAllowExpiration = oReader.ReadBoolean
      ' A count of zero skips the loop, and so does a negative count, since the loop bound is then
      ' below 0.
      Dim nCount As Integer = oReader.ReadInt32
      Dim oEquivalency As IOptionSearchEquivalency
      For nIndex As Integer = 0 To nCount - 1
        ' Each entry is built as the concrete type and then fills itself from the stream, so the
        ' bytes at this point must be in the layout that type's FromBinary reads.
        oEquivalency = New COptionSearchEquivalency
        oEquivalency.FromBinary(oReader)
        mlistEquivalencies.Add(oEquivalency)
      Next nIndex
      nCount = oReader.ReadInt32
      Dim oDistance As IOptionSearchDistance
      For nIndex As Integer = 0 To nCount - 1
        oDistance = New COptionSearchDistance
        oDistance.FromBinary(oReader)
        mlistDistances.Add(oDistance)
      Next nIndex
    Catch ex As System.Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sError)
      modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError)
    End Try
  End Sub

  ''' <summary>
  ''' Copies the scalar fields through the clone's property setters and copies the list contents
  ''' into the clone's own lists. The lists are new, but their entries are the same objects as in
  ''' this instance, so changing an entry's state affects both. If a filtered exception is logged,
  ''' the function falls through and returns Nothing.
  ''' </summary>
  Public Function Clone() As IOptionSearchSettings Implements IOptionSearchSettings.Clone
    Dim sError As String = String.Empty
    Try
      Dim nIndex As Integer
      Dim oClone As New COptionSearchSettings
      oClone.SearchOptionSpace = mbSearchOptionSpace
      oClone.SearchObjective = mnSearchObjective
      oClone.Highest = mbHighest
      oClone.AllowCrossATM = mbAllowCrossATM
      oClone.AllowExpiration = mbAllowExpiration
      oClone.ExpMaxOffset = mnExpMaxOffset
      oClone.ExpMinOffset = mnExpMinOffset
      oClone.StrikeMaxOffset = mnStrikeMaxOffset
      oClone.StrikeMinOffset = mnStrikeMinOffset
      For nIndex = 0 To mlistEquivalencies.Count - 1
        oClone.Equivalencies.Add(mlistEquivalencies(nIndex))
      Next nIndex
      For nIndex = 0 To mlistDistances.Count - 1
        oClone.Distances.Add(mlistDistances(nIndex))
      Next nIndex
      Return oClone
    Catch ex As System.Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sError)
      modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError)
    End Try
  End Function

  ''' <summary>
  ''' Compares field by field in a fixed order and returns at the first difference. Each step calls
  ''' CompareTo on the argument's value with this instance's value, so the sign is from the
  ''' argument's side. For example, if the argument's StrikeMinOffset is 5 and this one is 3,
  ''' 5.CompareTo(3) gives a positive result. Lists are compared by count first, then element by
  ''' element, and fully equal settings return 0.
  ''' </summary>
  Public Function CompareTo(ByVal oSettings As IOptionSearchSettings) As Integer Implements IOptionSearchSettings.CompareTo
    Dim sError As String = String.Empty
    Try
      Dim nIndex, nReturn As Integer
      nReturn = oSettings.SearchOptionSpace.CompareTo(mbSearchOptionSpace)
      If nReturn <> 0 Then
        Return nReturn
      End If
      nReturn = oSettings.SearchObjective.CompareTo(mnSearchObjective)
      If nReturn <> 0 Then
        Return nReturn
      End If
      nReturn = oSettings.Highest.CompareTo(mbHighest)
      If nReturn <> 0 Then
        Return nReturn
      End If
      nReturn = oSettings.StrikeMinOffset.CompareTo(mnStrikeMinOffset)
      If nReturn <> 0 Then
        Return nReturn
      End If
      nReturn = oSettings.StrikeMaxOffset.CompareTo(mnStrikeMaxOffset)
      If nReturn <> 0 Then
        Return nReturn
      End If
      nReturn = oSettings.ExpMinOffset.CompareTo(mnExpMinOffset)
      If nReturn <> 0 Then
        Return nReturn
      End If
      nReturn = oSettings.ExpMaxOffset.CompareTo(mnExpMaxOffset)
      If nReturn <> 0 Then
        Return nReturn
      End If
      ' Checking counts first guarantees that the index loop below never reads past the end of the
      ' argument's list.
      nReturn = oSettings.Equivalencies.Count.CompareTo(mlistEquivalencies.Count)
      If nReturn <> 0 Then
        Return nReturn
      End If
      For nIndex = 0 To mlistEquivalencies.Count - 1
        nReturn = oSettings.Equivalencies.Item(nIndex).CompareTo(mlistEquivalencies.Item(nIndex))
        If nReturn <> 0 Then
          Return nReturn
        End If
      Next nIndex
      nReturn = oSettings.Distances.Count.CompareTo(mlistDistances.Count)
      If nReturn <> 0 Then
        Return nReturn
      End If
      For nIndex = 0 To mlistDistances.Count - 1
        nReturn = oSettings.Distances.Item(nIndex).CompareTo(mlistDistances.Item(nIndex))
        If nReturn <> 0 Then
          Return nReturn
        End If
      Next nIndex
      ' Every path that reaches this line has nReturn equal to 0, either from the last element
      ' comparison or from the equal list counts.
      Return nReturn
    Catch ex As System.Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sError)
      ' After logging, execution falls out of the Try block and the function returns the Integer
      ' default of 0.
      modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError)
    End Try
  End Function

  ''' <summary>
  ''' Replaces the stored equivalencies only when the new list differs, so passing an identical list
  ''' leaves the dirty flag as it was. The method is Private but bound to the interface member, so
  ''' it is reachable only through an IOptionSearchSettings reference.
  ''' </summary>
  Private Sub UpdateEquivalencies(ByVal listEquivalencies As List(Of IOptionSearchEquivalency)) Implements IOptionSearchSettings.UpdateEquivalencies
    ' A count mismatch decides the result on its own. For example, 3 new entries against 2 stored
    ' gives 3.CompareTo(2) = 1, and the element loop is skipped. Equal counts fall through to the
    ' pairwise check, which stops at the first differing pair.
    Dim nResult As Integer = listEquivalencies.Count.CompareTo(mlistEquivalencies.Count)
    If nResult = 0 Then
      For nIndex As Integer = 0 To mlistEquivalencies.Count - 1
        nResult = listEquivalencies.Item(nIndex).CompareTo(mlistEquivalencies.Item(nIndex))
        If nResult <> 0 Then
          Exit For
        End If
      Next nIndex
    End If
    ' AddRange copies the entries into this object's own list, so later changes to the caller's
    ' list object do not alter these settings, although the entries themselves are shared.
    If nResult <> 0 Then
      mlistEquivalencies.Clear()
      mlistEquivalencies.AddRange(listEquivalencies)
    End If
    ' This assignment keeps a dirty flag that was set earlier if the lists already match.
    mbDirty = nResult <> 0 OrElse mbDirty
  End Sub

  ''' <summary>
  ''' Applies the same rule as UpdateEquivalencies to the distance list: count first, then pairwise,
  ''' with replacement and dirtying only on a difference.
  ''' </summary>
  Private Sub UpdateDistances(ByVal listDistances As List(Of IOptionSearchDistance)) Implements IOptionSearchSettings.UpdateDistances
    Dim nResult As Integer = listDistances.Count.CompareTo(mlistDistances.Count)
    If nResult = 0 Then
      For nIndex As Integer = 0 To mlistDistances.Count - 1
        nResult = listDistances.Item(nIndex).CompareTo(mlistDistances.Item(nIndex))
        If nResult <> 0 Then
          Exit For
        End If
      Next nIndex
    End If
    If nResult <> 0 Then
      mlistDistances.Clear()
      mlistDistances.AddRange(listDistances)
    End If
    mbDirty = nResult <> 0 OrElse mbDirty
  End Sub

  ''' <summary>
  ''' Reports whether any setter or Update method has changed a value since construction; loading
  ''' through FromBinary does not set it.
  ''' </summary>
  Public ReadOnly Property Dirty() As Boolean Implements IOptionSearchSettings.Dirty
    Get
      Dim sError As String = String.Empty
      Try
        Return mbDirty
      Catch ex As System.Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sError)
        modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError)
      End Try
    End Get
  End Property

  Public Property SearchOptionSpace() As Boolean Implements IOptionSearchSettings.SearchOptionSpace
    Get
      Dim sError As String = String.Empty
      Try
        Return mbSearchOptionSpace
      Catch ex As System.Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sError)
        modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError)
      End Try
    End Get
    Set(ByVal bSearchOptionSpace As Boolean)
      ' Comparing before assigning means that re-setting the current value leaves the flag alone.
      ' For example, writing True over True gives CompareTo 0, and the flag keeps its earlier
      ' state. Every setter below uses the same pattern.
      mbDirty = bSearchOptionSpace.CompareTo(mbSearchOptionSpace) <> 0 OrElse mbDirty
      mbSearchOptionSpace = bSearchOptionSpace
    End Set
  End Property

  Public Property SearchObjective() As IOptionSearchSettings.enuOptionSearchObjective Implements IOptionSearchSettings.SearchObjective
    Get
      Dim sError As String = String.Empty
      Try
        Return mnSearchObjective
      Catch ex As System.Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sError)
        modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError)
      End Try
    End Get
    Set(ByVal nSearchObjective As IOptionSearchSettings.enuOptionSearchObjective)
      mbDirty = nSearchObjective.CompareTo(mnSearchObjective) <> 0 OrElse mbDirty
      mnSearchObjective = nSearchObjective
    End Set
  End Property

  Public Property Highest() As Boolean Implements IOptionSearchSettings.Highest
    Get
      Dim sError As String = String.Empty
      Try
        Return mbHighest
      Catch ex As System.Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sError)
        modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError)
      End Try
    End Get
    Set(ByVal bHighest As Boolean)
      mbDirty = bHighest.CompareTo(mbHighest) <> 0 OrElse mbDirty
      mbHighest = bHighest
    End Set
  End Property

  Public Property AllowCrossATM() As Boolean Implements IOptionSearchSettings.AllowCrossATM
    Get
      Dim sError As String = String.Empty
      Try
        Return mbAllowCrossATM
      Catch ex As System.Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sError)
        modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError)
      End Try
    End Get
    Set(ByVal bAllowCrossATM As Boolean)
      mbDirty = bAllowCrossATM.CompareTo(mbAllowCrossATM) <> 0 OrElse mbDirty
      mbAllowCrossATM = bAllowCrossATM
    End Set
  End Property

  Public Property AllowExpiration() As Boolean Implements IOptionSearchSettings.AllowExpiration
    Get
      Dim sError As String = String.Empty
      Try
        Return mbAllowExpiration
      Catch ex As System.Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sError)
        modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError)
      End Try
    End Get
    Set(ByVal bAllowExpiration As Boolean)
      mbDirty = bAllowExpiration.CompareTo(mbAllowExpiration) <> 0 OrElse mbDirty
      mbAllowExpiration = bAllowExpiration
    End Set
  End Property

  Public Property StrikeMinOffset() As Integer Implements IOptionSearchSettings.StrikeMinOffset
    Get
      Dim sError As String = String.Empty
      Try
        Return mnStrikeMinOffset
      Catch ex As System.Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sError)
        modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError)
      End Try
    End Get
    Set(ByVal nStrikeMinOffset As Integer)
      mbDirty = nStrikeMinOffset.CompareTo(mnStrikeMinOffset) <> 0 OrElse mbDirty
      mnStrikeMinOffset = nStrikeMinOffset
    End Set
  End Property

  Public Property StrikeMaxOffset() As Integer Implements IOptionSearchSettings.StrikeMaxOffset
    Get
      Dim sError As String = String.Empty
      Try
        Return mnStrikeMaxOffset
      Catch ex As System.Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sError)
        modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError)
      End Try
    End Get
    Set(ByVal nStrikeMaxOffset As Integer)
      mbDirty = nStrikeMaxOffset.CompareTo(mnStrikeMaxOffset) <> 0 OrElse mbDirty
      mnStrikeMaxOffset = nStrikeMaxOffset
    End Set
  End Property

  Public Property ExpMinOffset() As Integer Implements IOptionSearchSettings.ExpMinOffset
    Get
      Dim sError As String = String.Empty
      Try
        Return mnExpMinOffset
      Catch ex As System.Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sError)
        modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError)
      End Try
    End Get
    Set(ByVal nExpMinOffset As Integer)
      mbDirty = nExpMinOffset.CompareTo(mnExpMinOffset) <> 0 OrElse mbDirty
      mnExpMinOffset = nExpMinOffset
    End Set
  End Property

  Public Property ExpMaxOffset() As Integer Implements IOptionSearchSettings.ExpMaxOffset
    Get
      Dim sError As String = String.Empty
      Try
        Return mnExpMaxOffset
      Catch ex As System.Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sError)
        modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError)
      End Try
    End Get
    Set(ByVal nExpMaxOffset As Integer)
      mbDirty = nExpMaxOffset.CompareTo(mnExpMaxOffset) <> 0 OrElse mbDirty
      mnExpMaxOffset = nExpMaxOffset
    End Set
  End Property

  ''' <summary>
  ''' Returns the live internal list, not a copy, so entries added or removed through it bypass the
  ''' dirty flag, unlike changes made through UpdateEquivalencies.
  ''' </summary>
  Public ReadOnly Property Equivalencies() As System.Collections.Generic.List(Of IOptionSearchEquivalency) Implements IOptionSearchSettings.Equivalencies
    Get
      Dim sError As String = String.Empty
      Try
        Return mlistEquivalencies
      Catch ex As System.Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sError)
        modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError)
      End Try
    End Get
  End Property

  ''' <summary>
  ''' Like Equivalencies, this hands out the live list, so direct edits are not tracked as changes.
  ''' </summary>
  Public ReadOnly Property Distances() As System.Collections.Generic.List(Of IOptionSearchDistance) Implements IOptionSearchSettings.Distances
    Get
      Dim sError As String = String.Empty
      Try
        Return mlistDistances
      Catch ex As System.Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sError)
        modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError)
      End Try
    End Get
  End Property

End Class
