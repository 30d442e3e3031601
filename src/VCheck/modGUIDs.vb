''' <summary>
''' Holds fixed string constants in one place: the executable name and GUID strings grouped under
''' the class, interface, enum or event their labels name. Each GUID is a compile-time constant, so
''' every user of a given name gets the same value on every build, and editing one changes it for
''' all of them.
''' </summary>
Module modGUIDs
    ''' <summary>
    ''' Public makes this name visible outside the assembly, while every other constant here is
    ''' Friend and stays inside it.
    ''' </summary>
    Public Const PRODUCTEXENAME As String = "VelmeVik50"
    Friend Const ASSEMBLY_GUID As String = "22713607-301B-40D2-8F9A-720C2FB14A12"

    Friend Const INSINIGUID As String = "3BA99922-A8BA-4911-92FB-379C206F3770"
    Friend Const INSDisplaySettingsGUID As String = "15B83D3F-8715-47CD-AB47-51A7DB76F8FB"
    '
    'IniFile Class and enums
    '
    Friend Const CIniClassId As String = "D20E4CFF-D7DB-418E-B828-05BED30DE872"
    ''' <summary>
    ''' Pairs with the class ID above, so changing one of the two does not change the other.
    ''' </summary>
    Friend Const CIniInterfaceId As String = "1479F1CC-6077-4B3A-A94A-DC40D2029B1E"
    '
    'MouseClasses
    '
    Friend Const enuMousePointers_GUID As String = "DFD5A988-0071-4754-BE5B-7928AEE01CFB"
    Friend Const INSMouseCBGUID As String = "2564F0F7-0C45-472B-A3DC-6D6EED5638A3"
    Friend Const INSMouseGUID As String = "EC3375ED-7AA6-49AF-9B1D-3D7579CF196E"
    Friend Const CBusyClassId As String = "BA007D72-B9C6-452A-A111-06F10B52C3EB"
    Friend Const CBusyInterfaceId As String = "3FC7FB4B-7D22-4A4D-AA1D-D75AF621D94A"
    Friend Const INSMouseFormGUID As String = "C507C1D3-623D-4CBF-B346-FF04A69C3568"

    ' Objects
    Friend Const IOTProcessStatusGUID As String = "3DB20F20-6B0F-452C-B414-31F3C529011C"

    ' GlobalEnums
    Friend Const enuOSVersion_GUID As String = "ABEE5CDD-E4D6-40A6-944B-577784537074"

    ' DrawEnums
    Friend Const enuLineStyle_GUID As String = "787EEE17-7823-4B54-ADC0-9CDBFC45733F"

    '
    'Standard Item GUID (used in all ComboBox/ListBox Item classes)
    '
    Friend Const ListItem_GUID As String = "CCCDC7A4-F434-42D2-BD13-0502A631E179"

    ' frmMsgBoxClass GUIDs
    Friend Const frmMsgBoxClassID As String = "95D8E0E7-DCAF-452A-828A-0D7C76EF5CE7"
    Friend Const frmMsgBoxInterfaceID As String = "A2181B4B-48E1-4701-8054-01DBC675F79E"
    ''' <summary>
    ''' The class, interface and event IDs form one set for the message box class.
    ''' </summary>
    Friend Const frmMsgBoxEventID As String = "C3F2EAF2-676D-425A-9095-114661184303"

End Module
