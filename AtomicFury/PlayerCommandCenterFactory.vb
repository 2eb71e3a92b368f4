' Returns a new CommandCenter at a fixed point for player numbers 1 to 5. Each point lies inside
' the same region as that player's cities from PlayerCitiesFactory, and any other number throws.
Imports System.Drawing

Public Class PlayerCommandCenterFactory

    Public Shared Function getCommandCenterForPlayerNumber(ByVal playerNumber As Integer) As CommandCenter
        If (playerNumber < 1) Or (playerNumber > 5) Then
            Throw New Exception("Programmer error: must pass in a number between 1 - 5")
        End If

        ' Starts as Nothing, but the range check above guarantees one branch assigns it, so
        ' Nothing is never returned.
        Dim returnValue As CommandCenter = Nothing

        If (playerNumber = 1) Then
            returnValue = New CommandCenter(New Point(378, 258))
        ElseIf (playerNumber = 2) Then
            returnValue = New CommandCenter(New Point(64, 77))
        ElseIf (playerNumber = 3) Then
            returnValue = New CommandCenter(New Point(637, 101))
        ElseIf (playerNumber = 4) Then
            returnValue = New CommandCenter(New Point(652, 393))
        ElseIf (playerNumber = 5) Then
            returnValue = New CommandCenter(New Point(73, 396))
        End If

        Return returnValue
    End Function
End Class
