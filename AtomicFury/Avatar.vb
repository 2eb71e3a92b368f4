' Loads one leader image and keeps it as three sprites at full size, 55 percent and 25 percent,
' all starting at the same position. Each size has one draw overload that blits at the sprite's
' own position and one that blits at a given point. Dispose frees all three surfaces, since each
' sprite owns the surface it shows.
Imports System.Drawing
Imports SdlDotNet.Graphics
Imports SdlDotNet.Graphics.Sprites


Public Class Avatar

    Public Name As String = ""
    Public LargeSprite As Sprite
    Public MediumSprite As Sprite
    Public SmallSprite As Sprite

    Public Sub New(ByVal name As String, ByVal imageLocation As String, ByVal position As Point)

        Me.Name = name
        Dim surface As New Surface(imageLocation)
        Me.LargeSprite = New Sprite(surface, position)
        ' A 200-pixel-wide image gives copies about 50 and 110 pixels wide.
        Me.SmallSprite = New Sprite(surface.CreateScaledSurface(0.25, 0.25, True), position)
        Me.MediumSprite = New Sprite(surface.CreateScaledSurface(0.55, 0.55, True), position)

    End Sub

    Public Sub DrawLarge(ByRef display As Surface)
        display.Blit(LargeSprite)
    End Sub

    ''' <summary>
    ''' Draws at the given point without moving the sprite.
    ''' </summary>
    Public Sub DrawLarge(ByRef display As Surface, ByVal position As Point)
        display.Blit(LargeSprite, position)
    End Sub

    Public Sub DrawMedium(ByRef display As Surface)
        display.Blit(MediumSprite)
    End Sub

    Public Sub DrawMedium(ByRef display As Surface, ByVal position As Point)
        display.Blit(MediumSprite, position)
    End Sub

    Public Sub DrawSmall(ByRef display As Surface)
        display.Blit(SmallSprite)
    End Sub

    Public Sub DrawSmall(ByRef display As Surface, ByVal position As Point)
        display.Blit(SmallSprite, position)
    End Sub

    Public Sub Dispose()
        Me.LargeSprite.Dispose()
        Me.MediumSprite.Dispose()
        Me.SmallSprite.Dispose()
    End Sub

End Class
