' Holds the assembly-wide constants and shared global state. The constants are project naming,
' relative file locations and translation identifiers. The fields are module-level, so every part
' of the assembly sees one shared instance of each manager, database and handle. Nothing here
' assigns them except the three admin message strings, so the rest stay Nothing, 0 or False until
' other code sets them.
Option Strict On
Option Explicit On

Imports VT = DravoNo.modVTTypes
Imports VTB = DravoNo.modVTBase
Imports VTCOA = VTVendorUtils100.modCOA
Imports VTS = DravoNo.modVTStrings
Imports VTDt = DravoNo.modVTDate
Imports VTFm = DravoNo.modVTForms
Imports VTFl = DravoNo.modVTFiles
Imports VTType = DravoNo.modVTTypeString
Imports VTPc = DravoNo.modVTProcess
Imports VTDTr = DravoNo.modVTDataTransform
Imports VTM = DravoNo.modVTMath

Imports VTNI = VTNDSServices100.NDSConstants
Imports VTD = VTVendorUtils100.NDSData
Imports VTV = VTVendorUtils100.modCOA
Imports VTO = DravoNo.modOTTypes
Imports VTE = DravoNo.modOTEnums
Imports VTA = VTOmniVestAPI100


Public Module modNSDataMain
    Friend Const PROJECT_NAME As String = "DataFeed"
    Friend Const PROJECT_NAME_SHORT As String = "NSData"
    Friend Const PROJECT_NAMESPACE As String = "MivoLor"
    Friend Const PROJECT_ASSEMBLY_KEY As String = "V:\VB60\Dlls\NSData.snk"

    ''' <summary>
    ''' These path constants start with a backslash, so they form a full path only when appended to
    ''' a directory string that has no trailing separator.
    ''' </summary>
    Friend Const VENDORSDATABASE As String = "\Dlls\Vendors.otd"
    Friend Const INDEXTRANSLATIONID As String = "NSData"
    Friend Const VENDORTRANSLATIONID As String = "11"
    Friend Const VENDORTRANSLATIONIDFUTURES As String = "14"
    Friend Const WEBINI As String = "\Database\VTWeb.INI"

    Friend Const INI_DB As String = "\VT.otd"
    Friend Const INI_TABLE As String = "INI"


    ''' <summary>
    ''' These three strings start as empty rather than Nothing, so concatenation or length checks on
    ''' them are valid before anything assigns them.
    ''' </summary>
    Public gsAdminMessageTitle As String = ""
    Public gsAdminMessageText As String = ""
    Public gsComputerId As String = ""

    Friend mnConnectionHandle As Integer

    Public gsRootPath As String
    Public gsPath As String
    Public goDPMgr As DravoNo.IOTDPMgr
    Public goIndiLib As DravoNo.CIndicatorLibBase
    Public gnAppWindow As IntPtr
    Public gnFLAppWindow As IntPtr
    Public gbServerScans As Boolean

    Public gnAdminMessageId As Integer
    Friend gbAdminMsgSaved As Boolean

    ''' <summary>
    ''' The installed data and the downloaded updates: symbol databases, history and chain files.
    ''' </summary>
    Public goDBCD As CFileDatabase
    Public goDBUpdates As CFileDatabase
    Public goTechnicalScans As CTechnicalScans
    Public goFundamentalScans As CFundamentalScans
    Public goSymbolListManager As CSymbolListManager
    Public goGroupsManager As CCustomGroupManager
    Public goOmniVestManager As COmniVestAccountsManager


    Friend moTranslation As VTVendorUtils100.CVendorsUtils
    Friend mnTranslation As Integer
    Friend gctlOmniScans As ctlOmniScans

    Public goSecurity As CSecurity

    ''' <summary>
    ''' This lock is shared by the whole assembly. With NoRecursion, a thread that already holds it
    ''' and tries to take it again gets LockRecursionException, and each acquire must be released on
    ''' the thread that made it.
    ''' </summary>
    Friend goCheckEntitlementsLock As New System.Threading.ReaderWriterLockSlim(System.Threading.LockRecursionPolicy.NoRecursion)

    Friend gsNirvanaINI As String
    Friend gsOmniDataINI As String

    Friend goSignalWatch As DravoNo.IOTSignalWatch

End Module
