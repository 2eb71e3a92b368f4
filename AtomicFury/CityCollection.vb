' Holds one player's cities, draws them together, reports whether none has health left, and picks
' one at random.
Imports SdlDotNet.Graphics

Public Class CityCollection

    ''' <summary>
    ''' The upper bound is 4, so there are five slots, indices 0 to 4, which PlayerCitiesFactory
    ''' fills.
    ''' </summary>
    Public cities(4) As City

    Public Sub Draw(ByRef display As Surface)
        For Each city As City In Me.cities
            city.Draw(display)
        Next

    End Sub

    Public Function AllCitiesDestroyed() As Boolean
        Dim returnValue As Boolean = True

        ' Stops at the first city with positive health, so zero or negative health counts as
        ' destroyed.
        For Each city As City In Me.cities
            If city.Health > 0 Then
                returnValue = False
                Exit For
            End If
        Next

        Return returnValue
    End Function

    Public Function RandomCity() As City
        Return Me.cities(RandomNumberProvider.GetRandomNumber(0, 4))
    End Function

End Class
