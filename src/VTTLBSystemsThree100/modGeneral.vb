' Defines the trace text file name and a shared INSMouse reference visible across the assembly.
#Region "Imports"

Imports DravoNo

#End Region

Module modGeneral

  Public Const VBTRACETXTFILE = "SystemTLB3.txt"

  'Various Interfaces

  Friend goMouse As INSMouse

End Module
