' Holds the product's names, its relative file paths, INI section names and a registry path prefix
' as module-wide constants, with a line-style enumeration.
Imports System.Runtime.InteropServices

Public Module modConstants
'*****************
'* Mode Constants
'*****************
Public Const PRODUCT                As String = "VelmeVik"    ' name of the product
Public Const PRODUCT_NAME_FULL_SHORT As String = "VCheck"
Public Const CLEAN_INI              As String = "Database\vtcln.ini"
Public Const CLEAN_LOG              As String = "vtclnlog.txt"
Public Const SECT_GENERAL           As String = "GENERAL"

''' <summary>
''' Composed from PRODUCT_NAME_FULL_SHORT, so it evaluates to Logs\VCheck.log and follows any rename
''' of that constant.
''' </summary>
Public Const ERROR_LOG              As String = "Logs\" & PRODUCT_NAME_FULL_SHORT & ".log"
''' <summary>
''' The value is in bytes.
''' </summary>
Public Const LIMITLOGSIZE           As Integer = 30000  ' 30 KBytes

''' <summary>
''' Ends in a backslash so that an executable name can be appended directly to form a registry
''' subkey path.
''' </summary>
Public Const REG_APP_PATH = "SOFTWARE\Microsoft\Windows\CurrentVersion\App Paths\"

Public Const INI_SECT_PROD = "VTDIR"
Public Const INI_SECT_PRODDLLS = "VTDIRDlls"

Public Const INI_SECT_PLUGINS = "PLUGINS"
Public Const INI_SECT_SYS = "WINSYSDIR"
Public Const INI_SECT_ADO = "MSADO"

Public Const INI_SECT_DAO = "MSDAO"
Public Const INI_SECT_WIN = "WINDIR"
Public Const INI_SECT_TEMP = "TEMPDIR"
Public Const INI_SECT_ROOT = "ROOTDIR"
Public Const INI_SECT_SYSADO = "SYSADO"

Public Const INI_SECT_REG = "REG"
Public Const INI_SECT_REGVER = "REGVER"

'*****************
'* Enumerations
'*****************
<Guid("787EEE17-7823-4B54-ADC0-9CDBFC45733F")> _
Public Enum enuLineStyle
    ''' <summary>
    ''' Values are set explicitly from 0 to 4, so stored or shared numbers stay valid if members are
    ''' reordered.
    ''' </summary>
    enuLineStyleSolid = 0
    enuLineStyleDash = 1
    enuLineStyleDot = 2
    enuLineStyleDashDot = 3
    enuLineStyleDashDotDot = 4
End Enum

End Module
