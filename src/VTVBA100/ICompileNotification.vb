' A Friend contract for objects that carry a string key, take a compile-project type and return a
' stack trace.
Option Explicit On
Friend Interface ICompileNotification

    Sub UpdateDelegate(ByVal nCompileType As DravoNo.enuVBACompileProject)
    Function Key() As String
    Function StackTrace() As String


End Interface
