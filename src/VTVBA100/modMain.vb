' Constants for compiling user code: reference and import lists, the voting-engine namespace,
' class and interface GUID strings, and language DLL paths.
Imports DravoNo.modBase
Imports System.Windows.Forms
Imports DravoNo.modDebugTrace
Imports VTUtility100.modStrings


Module modMain
    Public Const INI_DB As String = "\VelmeVik.otd"

    ''' <summary>
    ''' The list is comma-separated with no spaces. modSDKWrapper.Compile appends "," and the editor
    ''' DLL name to it, so new entries must follow the same form.
    ''' </summary>
    Friend Const msReferences As String = "Microsoft.VisualBasic.dll,System.dll,System.Data.dll,System.Drawing.dll,System.Windows.Forms.dll,System.XML.dll,DravoNo.dll,VTLanguage100.dll"
    Friend Const msImports As String = "Microsoft.VisualBasic,System,System.Collections,System.Data,System.Diagnostics,System.Drawing,System.Windows.Forms,System.Drawing.Color,DravoNo,VTLanguage100,VTLanguage100.Signal"

    Public Const gsPlotFlag As String = "_bPlotFlag"


    '=== VOTING ENGINE 
    Friend Const VOTING_ENG_NAMESPACE As String = "VTVotingEngine100"


    Friend Const CTestingClassId As String = "E40E5226-DCA1-437B-BCA2-7FE71DFC12F3"
    Friend Const CTestingInterfaceId As String = "66A81EA3-5FAB-47B2-8E03-CB1700565BC0"

    Friend Const CIDEClassID As String = "E6EFC2EA-275B-4319-9790-E51214580CCB"
    Friend Const CIDEInterfaceID As String = "01917C37-5D9F-483B-9BB3-83ECF365E743"
    Friend Const CIDEEventID As String = "00CD6E8C-5443-4CFD-9262-7ABE14981273"

    ''' <summary>
    ''' These are default relative paths. InitializeReferences in modVBA replaces both arrays with
    ''' copies of caller-supplied lists.
    ''' </summary>
    Friend msLanguageDll() As String = {"\Dlls\VTLanguage100.dll"}
    Friend masLanguageDll() As String = {"\Dlls\VTLanguage100.dll"}
End Module
