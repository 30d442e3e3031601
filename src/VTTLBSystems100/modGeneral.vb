' Holds a module-wide mouse field and the name of the trace text file.
Option Strict Off
Option Explicit On

Imports DravoNo

Module modGeneral
    Friend goMouse As INSMouse
    Public Const VBTRACETXTFILE As String = "SystemTLB.txt"
End Module
