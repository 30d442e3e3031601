''' <summary>
''' Holds shared constants visible across this assembly: a single en-US culture for formatting and
''' parsing that must not depend on the machine's locale, and custom FIX tag numbers stored as
''' strings. It also defines an internal version number, the multi-leg symbol separator, and control
''' characters Chr(1) through Chr(4), where Chr(1) is the standard FIX field delimiter SOH.
''' </summary>
Module modConstants

  Friend ReadOnly goUSCulture As New System.Globalization.CultureInfo("en-US")

#Region "SecurityList Field Numbers"
#End Region

#Region "Execution Report Field Numbers"
#End Region

  '***** Begin FIX Field values:
  Friend Const gnFIELD_SENDTOTYPE As String = "9751"
  Friend Const gnFIELD_SENDTO As String = "9752"
  Friend Const gnFIELD_USERID As String = "9753"
  Friend Const gnFIELD_PASSWD As String = "9754"
  Friend Const gnFIELD_COUNTRY As String = "9755"
  Friend Const gnFIELD_EXCHANGE As String = "9756"
  Friend Const gnFIELD_CUSTOMDATA As String = "9757"

#Region "FIX constants"
  Friend Const FIXINTERNALVERSION As Integer = 4
  Friend Const MLEGSYMBOLCHAR As Char = "|"c
  Friend Const SOH As Char = Chr(1)
  Friend Const SOH2 As Char = Chr(2)
  Friend Const SOH3 As Char = Chr(3)
  Friend Const SOH4 As Char = Chr(4)
#End Region
End Module
