Option Strict On
Option Explicit On

''' <summary>The part's security object that modMain.goSecurity holds (IDs in modMain); nothing calls a member of it.</summary>
Friend Class CSecurity
End Class
