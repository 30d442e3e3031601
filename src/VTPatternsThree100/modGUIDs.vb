' Holds fixed identifier strings in the 8-4-4-4-12 hexadecimal GUID layout: one assembly-wide
' value, then a class identifier and an interface identifier for the factory and for each pattern
' type. Nothing here runs. Visual Basic substitutes each Const value wherever it is referenced at
' compile time, so any change here affects all of those uses.
Option Explicit On
Option Strict On

''' <summary>
''' Friend keeps these constants visible only inside this assembly. As module members, they are
''' reached without an instance and without qualifying them by the module name.
''' </summary>
Friend Module modGUIDs
    '*****************************************************************************
    '*   All objects are versioned together.
    '*****************************************************************************
    Friend Const ASSEMBLY_GUID As String = "76129E4B-EBDE-47DA-8539-37E96E26ABA3"

    '===========================================================================
    '   FACTORY
    '===========================================================================
    Friend Const CPatternsLibClassId As String = "1A664ECC-75E4-4DDC-9A5A-CCADA10419E4"
    Friend Const CPatternsLibInterfaceId As String = "B49DC2DB-9731-4E76-A523-1BF0A9560DA6"

    Friend Const CPatternFibonacci3ClassId As String = ""
    Friend Const CPatternFibonacci3InterfaceId As String = ""

    ''' <summary>
    ''' Each pattern has two constants, a ClassId and an InterfaceId, and the two strings of every
    ''' filled pair shown here differ from each other.
    ''' </summary>
    Friend Const CPatternGap3ClassId As String = "A23B6103-262F-4973-941B-CF86DD967270"
    Friend Const CPatternGap3InterfaceId As String = "472E4B43-165A-432E-ACEB-48651739CB10"

    Friend Const CPatternSaucer3ClassId As String = "1EA35521-764A-4F09-B205-C3D71E484C63"
    Friend Const CPatternSaucer3InterfaceId As String = "F16E4A08-0BAD-43F2-8691-55106F935C49"

    Friend Const CPatternVolume3ClassId As String = "5704F8A2-CA67-46AC-A3D5-7BCC9DDFEE28"
    Friend Const CPatternVolume3InterfaceId As String = "6C8FF1BE-E513-4E8D-B4A8-0F4B15651D59"

    '--- v6.5.87 ---
    Friend Const CPatternTrendlines3ClassId As String = "BEE70D30-7731-4857-83C2-B016C21EA257"
    Friend Const CPatternTrendlines3InterfaceId As String = "623A3567-DACC-4E58-AFE2-3950CF334FBC"

    Friend Const CPatternConsolidations3ClassId As String = "F315DF02-6047-483E-A395-A45D7A8CA9FE"
    Friend Const CPatternConsolidations3InterfaceId As String = "CF1A5EEE-F117-416D-8D6A-F81A74CE6E0A"

    Friend Const CPatternSupportResistance3ClassId As String = "D45B3517-3B87-4120-8EBF-0CD554EB0AC2"
    Friend Const CPatternSupportResistance3InterfaceId As String = "639A9CB9-EFAE-42C8-AC48-51F8E0C5AB4E"

End Module
