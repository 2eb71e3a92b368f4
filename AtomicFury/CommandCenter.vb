' Holds a player's launch pad position and three deployment flags. Draw blits the pad and overlays
' the missile sprite at the same point when MissileDeployed is set.
Imports System.Drawing
Imports SdlDotNet.Graphics

Public Class CommandCenter

    Public Position As Point
    Public MissileDeployed As Boolean = False
    Public AntiAircraftDeployed As Boolean = False
    Public AntiMissileDeployed As Boolean = False

    Public Sub New(ByVal position As Point)
        Me.Position = position
    End Sub

    Public Sub Draw(ByRef display As Surface)
        display.Blit(CommandCenterSprites.CommandCenter, Me.Position)

        If Me.MissileDeployed Then
            display.Blit(CommandCenterSprites.MissileDeployed, Position)
        End If
    End Sub

End Class
