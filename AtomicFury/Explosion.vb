' Plays the explosion sound and steps an animated sprite forward one frame every 150 ms. After the
' last frame it raises NoLongerInUse, stops the timer and hides the sprite.
Imports System.Drawing
Imports System.Timers
Imports SdlDotNet.Graphics
Imports SdlDotNet.Graphics.Sprites

Public Class Explosion
    Implements ITemporaryDrawableEntity

    Private ExplosionSprite As AnimatedSprite

    Private WithEvents AnimationTimer As New Timer(150)
    Public Event NoLongerInUse(ByRef drawable As ITemporaryDrawableEntity) Implements ITemporaryDrawableEntity.NoLongerInUse

    Public Sub New(ByVal position As Point)
        Me.New(position, CommonSurfaces.Instance().ExplosionSurfaces)
    End Sub

    ''' <summary>
    ''' Lets derived classes supply their own frames. Built-in animation is switched off so the
    ''' timer alone sets the frame.
    ''' </summary>
    Protected Sub New(ByVal position As Point, ByVal frames As SurfaceCollection)
        CommonSounds.Explosion.Play()
        ExplosionSprite = New AnimatedSprite(frames, position)
        ExplosionSprite.Animate = False
        ExplosionSprite.Animations.Loop = False
        AnimationTimer.Start()
    End Sub

    Private Sub AnimationTimer_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles AnimationTimer.Elapsed
        ' Frames are numbered from 0. With 8 frames, the tick that finds frame 7 ends the
        ' animation instead of advancing.
        If ExplosionSprite.Frame = ExplosionSprite.Animations("Default").Count - 1 Then
            RaiseEvent NoLongerInUse(Me)
            AnimationTimer.Stop()
            ExplosionSprite.Visible = False
        Else
            ExplosionSprite.Frame += 1
        End If
    End Sub


    Public Sub Dispose() Implements IDisposable.Dispose
        ExplosionSprite.Surface = Nothing
        ExplosionSprite.Dispose()
        AnimationTimer.Dispose()
    End Sub

    Public Sub Draw(ByRef display As SdlDotNet.Graphics.Surface) Implements IDrawableEntity.Draw
        display.Blit(ExplosionSprite)
    End Sub

End Class
