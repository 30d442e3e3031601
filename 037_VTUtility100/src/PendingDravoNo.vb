' Interim: DravoNo's INSLoadSave, IWorld and IWindowInfo (issue 3) are not written yet. This file
' goes when they are in 002; the library only holds references of these types.
Public Interface INSLoadSave
End Interface
Public Interface IWorld
End Interface
Public Interface IWindowInfo
End Interface
