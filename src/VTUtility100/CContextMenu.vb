' Wraps a CMenuItem tree in a WinForms ContextMenu, shows it over a native window handle or a
' managed control, and passes clicks from any item in the tree on as one Click event. Initialize
' must run before either Show: it builds the ContextMenu from the tree's top-level MenuItems and
' subscribes to the Click of the root and every descendant. Dispose releases the ContextMenu, the
' item tree and the helper control. Exceptions that FilterNativeException accepts are logged
' through LogError and not rethrown.
Option Strict Off
Option Explicit On
Imports DravoNo.modOTError
<ComClass("9DC06027-5350-4A93-B4C8-6F0FCD24508B", "04119929-F22D-49BF-A80E-04882B89BCA3", "29C19A06-6131-4277-A084-6E290B31DE39")> Public Class CContextMenu
	Implements IDisposable
	
	''' <summary>
	''' Carries the parent id and id that the clicked CMenuItem passes up, unchanged.
	''' </summary>
	Public Event Click(ByVal sParentId As String, ByVal sId As String)
	
	''' <summary>
	''' Created with the instance and re-created by the handle overload of Show if Dispose has
	''' cleared it.
	''' </summary>
	Dim moDummyCtl As New Control
	Dim moMenuItem As CMenuItem
	
	Dim moContextMenu As ContextMenu
	
	Public ReadOnly Property Menu() As CMenuItem
		Get
			Dim sNativeException As String = String.Empty
			
			Try
				Menu = moMenuItem
			Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeException)
				LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeException, False)
			End Try
		End Get
	End Property
	
	Sub Initialize(ByVal oMenu As CMenuItem)
		
		Dim sNativeException As String = String.Empty
		
		Try
			moMenuItem = oMenu
			
			' The bound is Count - 1, so a menu with no top-level items gives a zero-length array
			' and an empty ContextMenu.
			Dim aMenuItems(oMenu.Menu.MenuItems.Count - 1) As MenuItem
			oMenu.Menu.MenuItems.CopyTo(aMenuItems, 0)
			
			moContextMenu = New ContextMenu(aMenuItems)
			
			' Subscribes the root and every nested item, so a click at any depth reaches
			' Menu_Click.
			AddItemClickHandlers(moMenuItem)
		Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeException)
			LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeException, False)
		End Try
		
	End Sub
	
	Sub Show(ByVal hWnd As IntPtr, ByVal nX As Integer, ByVal nY As Integer)
		
		Dim sNativeException As String = String.Empty
		
		Try
			' Show needs a Control: a zero-size control is placed inside the host window, and the
			' menu opens on the host at the screen point nX, nY. Initialize must run first because
			' moContextMenu is set only there.
			If moDummyCtl Is Nothing Then moDummyCtl = New Control
			Call modAppUtils.SetParent(moDummyCtl.Handle, hWnd)
			
			moDummyCtl.Size = New System.Drawing.Size(0, 0)
			' If moDummyCtl has no managed Parent, the control itself serves as host;
			' PointToClient turns the screen point into the host's client coordinates, which
			' ContextMenu.Show takes.
			Dim oHost As Control = If(moDummyCtl.Parent, moDummyCtl)
			moContextMenu.Show(oHost, oHost.PointToClient(New System.Drawing.Point(nX, nY)))
		Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeException)
			LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeException, False)
		End Try
		
	End Sub
	
	Sub Show(ByVal oCtl As Control, ByVal nX As Integer, ByVal nY As Integer)
		
		Dim sNativeException As String = String.Empty
		
		Try
			' Unlike the handle overload, nX and nY go straight through and are read as client
			' coordinates of oCtl.
			moContextMenu.Show(oCtl, New System.Drawing.Point(nX, nY))
		Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeException)
			LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeException, False)
		End Try
		
	End Sub
	
	''' <summary>
	''' Walks the tree depth-first, adding Menu_Click to each node before its children.
	''' </summary>
	Private Sub AddItemClickHandlers(ByVal oMenu As CMenuItem)
		
		AddHandler oMenu.Click, AddressOf Menu_Click
		
		Dim oItem As CMenuItem
		
		For Each oItem In oMenu.Items
			Call AddItemClickHandlers(oItem)
		Next
	End Sub
	
	''' <summary>
	''' Each member is set to Nothing after release, so a second Dispose skips it.
	''' </summary>
	Public Sub Dispose() Implements IDisposable.Dispose
		
		Dim sNativeException As String = String.Empty
		
		Try
			If Not (moContextMenu Is Nothing) Then
				moContextMenu.Dispose()
				moContextMenu = Nothing
			End If
			
			If Not moMenuItem Is Nothing Then
				moMenuItem.Dispose()
				moMenuItem = Nothing
			End If
			
			If Not moDummyCtl Is Nothing Then
				moDummyCtl.Dispose()
				moDummyCtl = Nothing
			End If
		Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeException)
			LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeException, False)
		End Try
		
	End Sub
	
	
	''' <summary>
	''' Re-raises every item click as this object's Click.
	''' </summary>
	Private Sub Menu_Click(ByVal sParentId As String, ByVal sId As String)
		
		Dim sNativeException As String = String.Empty
		
		Try
			RaiseEvent Click(sParentId, sId)
		Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeException)
			LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeException, False)
		End Try
		
	End Sub
End Class
