' Holds the product database file name, which starts with a backslash.
Option Strict Off
Option Explicit On

Module modMain

    Friend Const PRODUCTMDB As String = "\VelmeVik.vtd"

End Module
