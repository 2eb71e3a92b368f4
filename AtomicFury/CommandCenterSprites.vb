' Shared pad and missile sprites, loaded once and drawn by CommandCenter.
Imports SdlDotNet.Graphics
Imports SdlDotNet.Graphics.Sprites

Public Class CommandCenterSprites

    Public Shared CommandCenter As New Sprite(New Surface("Resources\images\game\Launchpad.png"))
    Public Shared MissileDeployed As New Sprite(New Surface("Resources\images\game\Missile.png"))

End Class
