Option Strict On
Option Explicit On

Namespace Global.VTVendorUtils100

    ''' <summary>
    ''' The vendors' symbol translation (library VTVendorUtils100, not in the repository) that
    ''' modNSDataMain.moTranslation holds; nothing creates it or calls a member of it.
    ''' </summary>
    Public Class CVendorsUtils
    End Class

End Namespace
