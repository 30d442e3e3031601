''' <summary>
''' Holds compile-time constants for version strings, file names, folder and extension suffixes,
''' component names and namespace names. Most derived values are built by joining a few base
''' literals, chiefly the major, release and build parts and PRODUCT_DISPLAY_VERSION. Changing one
''' base value therefore changes every string built from it. Because Const values are inlined where
''' they are used, every referencing project must be recompiled to pick up a change. The module
''' holds no mutable state and needs no call order.
''' </summary>
Public Module modGlobalConstants
    Public Const RELEASETYPE As enuReleaseType = enuReleaseType.PRERELEASE
    Public Const PRODUCT_MAJOR As String = "10"
    Public Const PRODUCT_VERSION_RELEASE As String = "6"
    Public Const REVISION_LETTER As String = "G"
    Public Const PRODUCT_VERSION_BUILD As String = "50"
    Public Const PRODUCT_VERSION_BUILD_OFFSET As Integer = 0
    Public Const PRODUCT_NAME As String = "VelmeVik"
    Public Const PRODUCT_NAME_SHORT As String = "VT"
    Public Const PRODUCT_XPRESS_NAME As String = "VelmeVik Xpress"
    Public Const PRODUCT_XPRESS_NAME_SHORT As String = "VTX"

    ''' <summary>
    ''' A literal that is not built from PRODUCT_MAJOR or PRODUCT_VERSION_RELEASE. It is appended
    ''' with no separator to the short name, the license file and every namespace below, so changing
    ''' it renames all of them together, for example "VT100.lfi" and "VTIndi100".
    ''' </summary>
    Public Const PRODUCT_DISPLAY_VERSION As String = "100"
    ''' <summary>
    ''' This is typed separately, not built from PRODUCT_MAJOR, so the two must be kept in step by
    ''' hand. PRODUCT_NAME_FULL becomes "VelmeVik 10.0".
    ''' </summary>
    Public Const PRODUCT_NAME_VERSION As String = "10.0"
    Public Const DISPLAY_VER As String = "10.0"
    Public Const PRODUCT_VERSION_Main As String = "10"
    Public Const PRODUCT_DRIVE As String = "V:"

    Public Const PRODUCT_VERSION_FULL As String = PRODUCT_MAJOR & "." & _
                                                        PRODUCT_VERSION_RELEASE & "." & _
                                                        PRODUCT_VERSION_BUILD & "." & _
                                                        "0"
    Public Const PRODUCT_NAME_FULL As String = PRODUCT_NAME & " " & _
                                                PRODUCT_NAME_VERSION
    ''' <summary>
    ''' Has no space between its parts, unlike PRODUCT_NAME_FULL, so it gives "VT100".
    ''' </summary>
    Public Const PRODUCT_NAME_FULL_SHORT As String = PRODUCT_NAME_SHORT & PRODUCT_DISPLAY_VERSION
    Public Const PRODUCT_XPRESS_NAME_FULL As String = PRODUCT_XPRESS_NAME & " " & _
                                                        PRODUCT_NAME_VERSION
    Public Const COMPANY_NAME As String = "Contoso Systems, Inc."
    Public Const COMPANY_NAME_SHORT As String = "Contoso"
    Public Const COPYWRITE_DATE As String = "2013"
    Public Const COPYWRITE As String = "Copyright(c) " & COPYWRITE_DATE & " " & _
                                            COMPANY_NAME
    ''' <summary>
    ''' Has no extension, so callers must add one if they need it.
    ''' </summary>
    Public Const PRODUCTEXENAME As String = "VelmeVik" & PRODUCT_DISPLAY_VERSION
    ''' <summary>
    ''' Only this license file name follows the display version. LICENSE_FILEX stays "VTX.lfi"
    ''' whatever the version constants hold.
    ''' </summary>
    Public Const LICENSE_FILE As String = "VT" & PRODUCT_DISPLAY_VERSION & ".lfi"
    Public Const LICENSE_FILEX As String = "VTX.lfi"
    ' The WebIni File is added VTWeb.ini
    Public Const WEBINI_FILE As String = "VTWeb.INI"

    ' Directories
    Public Const LIBRARY_EXT As String = ".nsl"
    ''' <summary>
    ''' The folder constants start with a backslash and the extensions start with a dot. They are
    ''' meant to be appended straight onto a path with no trailing separator or onto a bare file
    ''' name, for example base &amp; PROFILE_DIR gives base &amp; "\PROFILES".
    ''' </summary>
    Public Const PROFILE_DIR As String = "\PROFILES"
    Public Const PROFILE_EXT As String = ".vtp"
    Public Const RESULTS_DIR As String = "\RESULTS"
    Public Const RESULTS_EXT As String = ".otr"
    Public Const STRATEGY_DIR As String = "\Strategies"
    Public Const STRATEGY_EXT As String = ".ots"
    ' Namespace Constants
    Public Const INDI_NAMESPACE As String = "VTIndi" & PRODUCT_DISPLAY_VERSION
    Public Const SYSTEM_NAMESPACE As String = "VTSystems" & PRODUCT_DISPLAY_VERSION


    ' Indicator Constants
    Public Const GMMA As String = "GMMA"
    Public Const PRING As String = "Pring"
    Public Const FVE As String = "FVE"
    Public Const DBOX As String = "DBox"
    Public Const VOLUMESYSTEM As String = "VolumeSystems"
    Public Const ARMSUPPORT As String = "ARMSupport"
    Public Const CAM As String = "CamPivot"
    Public Const RISINGSTOP As String = "RisingStop"

    ''' <summary>
    ''' Like the names above, these are plain component names with no version suffix. The namespace
    ''' constants below spell the same names out again instead of reusing these.
    ''' </summary>
    Public Const RSITLB As String = "RSITLB"
    Public Const NSP31 As String = "NSP31"


    Public Const TB As String = "TrendBreak"
    Public Const TLB As String = "TLBSystems"
    Public Const TLB2 As String = "TLBSystemsTwo"
    Public Const CANDLEPS = "CandlePatternSystems"
    Public Const CPS = "PatternSystems"
    Public Const CPS2 = "PatternSystemsTwo"
    Public Const VALIDTL = "ValidTrendLine"
    Public Const RMSTOP = "RMStop"
    Public Const TRADABILITY = "TradabilityIndex"

    ' Indicator Constants
    Public Const GMMA_NAMESPACE As String = "VTGMMA" & PRODUCT_DISPLAY_VERSION
    Public Const PRING_NAMESPACE As String = "VTPring" & PRODUCT_DISPLAY_VERSION
    Public Const FVE_NAMESPACE As String = "VTFVE" & PRODUCT_DISPLAY_VERSION
    Public Const DBOX_NAMESPACE As String = "VTDBox" & PRODUCT_DISPLAY_VERSION

    ' System Constants
    Public Const VOLUMESYSTEM_NAMESPACE As String = "VTVolumeSystems" _
                                                    & PRODUCT_DISPLAY_VERSION
    Public Const ARMSUPPORT_NAMESPACE As String = "VTARMSupport" _
                                                    & PRODUCT_DISPLAY_VERSION
    Public Const CAMPIVOT_NAMESPACE As String = "VTCamPivot" _
                                                    & PRODUCT_DISPLAY_VERSION

    Public Const RISINGSTOP_NAMESPACE As String = "VTRisingStop" _
                                                    & PRODUCT_DISPLAY_VERSION

    Public Const RSITLB_NAMESPACE As String = "VTRSITLB" _
                                                    & PRODUCT_DISPLAY_VERSION
    Public Const NSP31_NAMESPACE As String = "VTNSP31" _
                                                    & PRODUCT_DISPLAY_VERSION


    ''' <summary>
    ''' Uses the text of TB ("TrendBreak") under a different constant name, giving
    ''' "VTTrendBreak100".
    ''' </summary>
    Public Const TRENDBREAK_NAMESPACE As String = "VTTrendBreak" _
                                                & PRODUCT_DISPLAY_VERSION
    Public Const TLB_NAMESPACE As String = "VTTLBSystems" _
                                            & PRODUCT_DISPLAY_VERSION
    Public Const TLB2_NAMESPACE As String = "VTTLBSystemsTwo" _
                                            & PRODUCT_DISPLAY_VERSION
    Public Const CANDLEPS_NAMESPACE As String = "VTCandlePatternSystems" _
                                            & PRODUCT_DISPLAY_VERSION
    Public Const CPS_NAMESPACE As String = "VTPatternSystems" _
                                            & PRODUCT_DISPLAY_VERSION
    Public Const CPS2_NAMESPACE As String = "VTPatternSystemsTwo" _
                                            & PRODUCT_DISPLAY_VERSION
    ''' <summary>
    ''' Unlike the namespaces above, this one and the two below have no "VT" prefix, so this one
    ''' gives "ValidTrendLine100".
    ''' </summary>
    Public Const VALIDTL_NAMESPACE As String = "ValidTrendLine" _
                                            & PRODUCT_DISPLAY_VERSION

    Public Const RMSTOP_NAMESPACE As String = "RMStop" _
                                            & PRODUCT_DISPLAY_VERSION

    ''' <summary>
    ''' Gives "TradabilityIndex100", the same text as TRADABILITY with only the display version
    ''' added.
    ''' </summary>
    Public Const TRADABILITY_NAMESPACE As String = "TradabilityIndex" _
                                            & PRODUCT_DISPLAY_VERSION

End Module
