' Declares one module-level Friend field and a public constant holding a trace text file name.
Option Strict On
Option Explicit On
Option Infer Off


Imports DravoNo
Module modGeneral

    Friend goMouse As INSMouse

    Public Const VBTRACETXTFILE As String = "SystemTLB2.txt"

End Module
