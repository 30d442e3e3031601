Option Strict On
Option Explicit On

''' <summary>The pattern manager that modMain.goPatternMgr holds; nothing in the repository calls a member of it.</summary>
Public Class CPatternManager
End Class
