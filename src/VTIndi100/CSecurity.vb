Option Strict On
Option Explicit On

''' <summary>The part's security object that modMain.goSecurity holds (IDs in modGUIDs); nothing calls a member of it.</summary>
Public Class CSecurity
End Class
