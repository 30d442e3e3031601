' Holds the class and interface identifier strings for the library's main class and for each
' loader class, one matching pair per class. They are Friend constants, so they are visible only
' inside this assembly.
Option Strict Off
Option Explicit On

Public Module modGuids


#Region " Class IDs"
    Friend Const CLoadSaveLibClassId As String = "3CBCF009-094B-4F64-805E-79F3D482C3EE"
    Friend Const CLoadSaveLibInterfaceId As String = "33ABBF1D-CFED-49B6-BF7F-BB31906F655E"

    Friend Const CLSAIQClassId As String = "0AA0AD89-FED7-499D-9538-E80FB454968B"
    Friend Const CLSAIQInterfaceId As String = "E3E15A87-6EE6-4784-B851-A6E386BF29FA"

    Friend Const CLSMetaStockClassId As String = "9C532450-84C3-4F15-942D-5A2E5C32E2C7"
    Friend Const CLSMetaStockInterfaceId As String = "3AC8CD4F-5A6A-425C-BD50-4C27B05B42B1"

    Friend Const CLSNirvanaClassId As String = "A9AC1E67-B4F4-40B1-9F82-201354B83779"
    Friend Const CLSNirvanaInterfaceId As String = "030DC197-E04C-4B95-8C5E-D5447272D194"

    Friend Const CLSTC2000ClassId As String = "38FA0234-2002-4222-8D98-3799652140D5"
    Friend Const CLSTC2000InterfaceId As String = "903FB9D4-E6AA-48EC-9039-D8323212119A"

    Friend Const CLSCSVClassID As String = "13C10AAE-E0FE-4184-BBA2-53296D15EF57"
    Friend Const CLSCSVInterfaceID As String = "6FF23C72-61BC-425F-B182-2796516AF018"

#End Region

#Region " Optimizer GUIDs"
#Disable Warning WS201 ' Forms, classes, and exceptions should be public
    ''' <summary>
    ''' This pair sits in its own region apart from the other loaders, with analyzer warning WS201
    ''' suppressed around it.
    ''' </summary>
    Friend Const CLSCSIClassId As String = "BB716F0D-C1BA-4BF1-BC95-8D31EA541CD2"
    Friend Const CLSCSIInterfaceId As String = "9A2BCF06-44B0-4289-A5A8-786682A60437"
#Enable Warning WS201 ' Forms, classes, and exceptions should be public

#End Region
End Module
