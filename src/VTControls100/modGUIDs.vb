Option Strict On
Option Explicit On

''' <summary>
''' COM identities for the library. Each ComClass needs a class, interface and event ID. Every value
''' must be unique. Changing one changes the identity that registered clients resolve, so these
''' values must stay fixed once shipped.
''' </summary>
Friend Module modGUIDs

    'Control GUIDs
    Friend Const CControlButtonClassID As String = "2275DD38-70AC-4135-A86E-63E5D7C00A7C"
    ''' <summary>
    ''' The interface ID names the default class interface that COM clients bind to, and the event
    ''' ID names the separate source interface through which the class's events reach them, so each
    ''' role needs its own GUID.
    ''' </summary>
    Friend Const CControlButtonInterfaceID As String = "83D6BA4A-2C63-4A26-82AA-FDB0DEEE3D79"
    Friend Const CControlButtonEventID As String = "9EF74F93-3845-4123-A340-C4937164C65A"

    ''' <summary>
    ''' Each control group lists its triple as class, interface, event, the same order in which the
    ''' ComClass attribute on CVTControlsLib takes its three arguments; passing them in another
    ''' order would register the wrong GUID for each role.
    ''' </summary>
    Friend Const CControlCheckboxClassID As String = "24E711A8-89E6-4620-AB7A-0A1FD7BF4C4C"
    Friend Const CControlCheckboxInterfaceID As String = "3618B5C5-F535-4DF1-A74A-701423B18A45"
    Friend Const CControlCheckboxEventID As String = "1EE9C543-B275-400E-AF70-D5C7B94D65C1"

    Friend Const CControlClockClassID As String = "5927174A-C218-4C44-A2F5-6668CDF9ADAD"
    Friend Const CControlClockInterfaceID As String = "99ECAA6F-5BA3-48C1-A953-E0F7FFA975CB"
    Friend Const CControlClockEventID As String = "0E4E5585-2EFA-4AED-AB62-0B676A835113"

    ''' <summary>
    ''' The values are registry-format GUID strings without braces, the form the ComClass attribute
    ''' on CVTControlsLib is given, and they are kept as Const so they can appear as attribute
    ''' arguments.
    ''' </summary>
    Friend Const CControlComboBoxClassID As String = "D42677ED-3591-4108-A067-CC00E91A42EF"
    Friend Const CControlComboBoxInterfaceID As String = "6EBA2198-A88A-4387-8E1C-C1EDA8D644E6"
    Friend Const CControlComboBoxEventID As String = "BC7257B9-3268-4B88-8723-88DEE08CDAC0"

    Friend Const CControlDisplayColorsClassID As String = "BBEC33A3-C5C4-4EE1-A009-F113CA33301F"
    Friend Const CControlDisplayColorsInterfaceID As String = "BFAB1100-E4E9-424C-AAB6-9803E6E4963F"
    Friend Const CControlDisplayColorsEventID As String = "7CEC2245-69DE-45B1-A2BC-6C3F49BC559C"

    Friend Const CControlFrameClassID As String = "E06DC806-B5A0-43B6-91BE-977C3052CE12"
    Friend Const CControlFrameInterfaceID As String = "843B0965-0D22-4299-901D-5CDF24C1BFCA"
    Friend Const CControlFrameEventID As String = "64F23CB1-2B6C-4B38-87B8-D67539394C9A"

    Friend Const CControlGridClassID As String = "179AD438-DD26-4AED-80CB-8CA7413A3EDE"
    Friend Const CControlGridInterfaceID As String = "ECFECC81-F0FA-4EBF-A763-E72C9B953122"
    Friend Const CControlGridEventID As String = "EA7AFE4D-FBA7-434E-B1A0-E3E5703C27DB"

    Friend Const CControlHScrollbarClassID As String = "61C18D43-1800-435B-BBE5-6BD9E3BADD80"
    Friend Const CControlHScrollbarInterfaceID As String = "DFD4F199-EE2F-4DF1-9FED-DAE30937D15F"
    Friend Const CControlHScrollbarEventID As String = "DF6781D1-1527-4A73-A2E8-CC5813234138"

    Friend Const CControlLabelClassID As String = "FE8BA2BD-FA90-485D-86F1-0A90811B1590"
    Friend Const CControlLabelInterfaceID As String = "6CE29CDA-6703-4DCB-8CFE-5B0EBA4EFCCA"
    Friend Const CControlLabelEventID As String = "719ED397-5552-49A0-B2A9-42C6FDB823EB"

    Friend Const CControlOptionButtonClassID As String = "DB7EC3C9-96E8-41D4-BD4F-EBF22FD7A67C"
    Friend Const CControlOptionButtonInterfaceID As String = "08E5E619-3C80-4110-ACE0-7927B8235F8D"
    Friend Const CControlOptionButtonEventID As String = "D42D85AF-FE46-4EC7-A24D-E28385AB2E5B"

    Friend Const CControlStatusbarClassID As String = "EB05F1DC-67A4-455E-8770-B754C8553822"
    Friend Const CControlStatusbarInterfaceID As String = "A3951690-F486-4085-875B-EA364A54AE0E"
    Friend Const CControlStatusbarEventID As String = "023EFF27-A2D4-42F1-BFB3-B475D347E5EB"

    Friend Const CControlVScrollbarClassID As String = "66F87072-9DAC-40BD-BED6-E031725C02F8"
    Friend Const CControlVScrollbarInterfaceID As String = "282626A3-13BC-4B55-A38E-668925EAE571"
    Friend Const CControlVScrollbarEventID As String = "277E3AC7-8B9F-4111-A4FB-67C3C51937A5"

    Friend Const CControlWorldGridClassID As String = "E7328912-DFC3-453B-A45D-76840D512BF9"
    Friend Const CControlWorldGridInterfaceID As String = "CAE4B11E-F57F-4D81-BC1D-FCD8730DB41D"
    Friend Const CControlWorldGridEventID As String = "C19CA6AD-E91F-4FE9-8D7B-17C1C5D7919E"

    'Misc
    Friend Const CVTControlsLibClassID As String = "7EBE060D-A973-4637-883C-839C66187AF4"
    ''' <summary>
    ''' Triple used by the ComClass attribute on CVTControlsLib.
    ''' </summary>
    Friend Const CVTControlsLibInterfaceID As String = "C6B5472B-839F-4B5A-BA71-DC43A7E3ACD6"
    Friend Const CVTControlsLibEventID As String = "99AB6599-0B86-45F4-B47F-E8E4C315B376"

    Friend Const CTexturedSquareClassID As String = "46232BEC-58BF-4F32-80A4-D894B89A5D19"
    Friend Const CTexturedSquareInterfaceID As String = "B2F92D53-74A3-4EA4-9106-1FEA6A925EBD"
    Friend Const CTexturedSquareEventID As String = "CD4F0012-CABE-4A9F-81F7-1D0BF06A558D"

    ''' <summary>
    ''' Used by the Guid attributes on IVTControls and IVTControlsClient.
    ''' </summary>
    Friend Const IVTControls_GUID As String = "D0D5D2D0-5936-4913-91C5-270AC6BCF28A"
    Friend Const IVTControlsClient_GUID As String = "11269775-9E85-4295-877E-FE22B566D3F6"
End Module
