' Models one city as a screen position and a health value that starts at 100. Draw chooses a
' sprite from the current health, and IntersectsWithPoint tests whether a point lies on the city.
' Health is a public field, so Draw shows whatever value it holds when called.
Imports System.Drawing
Imports SdlDotNet.Graphics

Public Class City

    Public Position As Point
    Public Health As Integer = 100

    Public Sub New(ByVal position As Point)
        Me.Position = position
    End Sub

    ''' <summary>
    ''' Bands are checked from high to low. Health 100 draws LargeCity, 50 draws Town, and 0 or
    ''' below draws Crater. Metropolis needs health above 100.
    ''' </summary>
    Public Sub Draw(ByVal display As Surface)
        If Me.Health > 100 Then
            display.Blit(CitySprites.Metropolis, Me.Position)
        ElseIf Me.Health >= 81 Then
            display.Blit(CitySprites.LargeCity, Me.Position)
        ElseIf Me.Health >= 61 Then
            display.Blit(CitySprites.SmallCity, Me.Position)
        ElseIf Me.Health >= 41 Then
            display.Blit(CitySprites.Town, Me.Position)
        ElseIf Me.Health >= 21 Then
            display.Blit(CitySprites.Village, Me.Position)
        ElseIf Me.Health >= 1 Then
            display.Blit(CitySprites.Hut, Me.Position)
        Else 'zero!
            display.Blit(CitySprites.Crater, Me.Position)
        End If
    End Sub

    Public Function IntersectsWithPoint(ByVal point As Point) As Boolean
        ' Both edges are inclusive. The box always uses LargeCity's size, whichever sprite is
        ' drawn.
        If (point.X >= Me.Position.X And point.X <= CitySprites.LargeCity.Width + Me.Position.X) Then
            If (point.Y >= Me.Position.Y And point.Y <= CitySprites.LargeCity.Height + Me.Position.Y) Then
                Return True
            End If
        End If

        Return False
    End Function

End Class
