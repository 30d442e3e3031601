Imports DravoNo

''' <summary>
''' The core library's globals: the look of the world map and its colour transform, created once
''' by the program's start (the world itself is VTUtility100.modUtilityMain.goWorld).
''' </summary>
Public Module modCore

    Public goUserInterface As IVTUserInterface
    Public goTransform As CTransform

    ''' <summary>The settings file beside the program (the INI table of VelmeVik.otd).</summary>
    Friend Function SettingsPath() As String
        Return VTUtility100.modAppUtils.AppPath() & OTMDB
    End Function

    ''' <summary>A shape's name as the Map Properties lists show it: its number of sides, 0 is round.</summary>
    Friend Function GetShapeText(ByVal nShape As Integer) As String
        Select Case nShape
            Case 3 : Return "Triangle"
            Case 4 : Return "Square"
            Case 5 : Return "Pentagon"
            Case 6 : Return "Hexagon"
            Case 7 : Return "Heptagon"
            Case 8 : Return "Octagon"
            Case Else : Return "Circle"
        End Select
    End Function

    ''' <summary>The shape (number of sides, 0 is round) of a name that GetShapeText gives.</summary>
    Friend Function GetShapeFromText(ByVal sShape As String) As Integer
        For nShape As Integer = 3 To 8
            If GetShapeText(nShape) = sShape Then Return nShape
        Next
        Return 0
    End Function

End Module
