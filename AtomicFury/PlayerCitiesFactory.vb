' Builds a new CityCollection for a player number from 1 to 5, placing that player's five cities
' at fixed pixel points on the 800 by 600 display. Each call creates new City objects at full
' health, so separate calls never share cities. Each player's cities sit in their own region of
' the screen, next to the command center that PlayerCommandCenterFactory gives the same number.
Imports System.Drawing

Public Class PlayerCitiesFactory

    Public Shared Function GetCitiesForPlayerNumber(ByVal playerNumber As Integer) As CityCollection
        ' Rejects any number outside 1 to 5 before building, so one branch below always fills all
        ' five slots. For example, 0 or 6 throws.
        If (playerNumber < 1) Or (playerNumber > 5) Then
            Throw New Exception("Programmer error: must pass in a number between 1 - 5")
        End If

        Dim returnValue As New CityCollection

        ' Points are the top-left corners passed to Blit. Player 1 is near the centre (x 313 to
        ' 448), player 2 is top left, player 3 top right, player 4 lower right, and player 5 lower
        ' left.
        If (playerNumber = 1) Then
            returnValue.cities(0) = New City(New Point(313, 160))
            returnValue.cities(1) = New City(New Point(408, 161))
            returnValue.cities(2) = New City(New Point(316, 304))
            returnValue.cities(3) = New City(New Point(448, 261))
            returnValue.cities(4) = New City(New Point(402, 323))
        ElseIf (playerNumber = 2) Then
            returnValue.cities(0) = New City(New Point(51, 128))
            returnValue.cities(1) = New City(New Point(130, 85))
            returnValue.cities(2) = New City(New Point(143, 13))
            returnValue.cities(3) = New City(New Point(213, 44))
            returnValue.cities(4) = New City(New Point(292, 13))
        ElseIf (playerNumber = 3) Then
            returnValue.cities(0) = New City(New Point(470, 13))
            returnValue.cities(1) = New City(New Point(580, 15))
            returnValue.cities(2) = New City(New Point(545, 85))
            returnValue.cities(3) = New City(New Point(717, 74))
            returnValue.cities(4) = New City(New Point(631, 153))
        ElseIf (playerNumber = 4) Then
            returnValue.cities(0) = New City(New Point(742, 238))
            returnValue.cities(1) = New City(New Point(653, 280))
            returnValue.cities(2) = New City(New Point(740, 320))
            returnValue.cities(3) = New City(New Point(584, 336))
            returnValue.cities(4) = New City(New Point(538, 396))
        ElseIf (playerNumber = 5) Then
            returnValue.cities(0) = New City(New Point(17, 238))
            returnValue.cities(1) = New City(New Point(74, 279))
            returnValue.cities(2) = New City(New Point(17, 322))
            returnValue.cities(3) = New City(New Point(119, 342))
            returnValue.cities(4) = New City(New Point(175, 402))
        End If

        Return returnValue
    End Function


End Class
