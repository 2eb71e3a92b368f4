Imports SdlDotNet.Core
Imports SdlDotNet.Graphics
Imports SdlDotNet.Graphics.Sprites
Imports SdlDotNet.Input
Imports System.Drawing

Public Class MainMenu : Implements IScreen
#Region "Members"
    Private Background As Sprite
    ''' <summary>
    ''' These two-frame sprites act as buttons. Frame 0 is the idle image and frame 1 the hover
    ''' image, and HandleMouseMotion switches between them.
    ''' </summary>
    Private NewGameButton As AnimatedSprite
    Private QuitGameButton As AnimatedSprite
#End Region 'Members

#Region "Events"
    Event RequestedNewGame()
    Event RequestedQuit()
#End Region 'Events

#Region "Constructor"
    Public Sub New()
        InitializeSprites()
    End Sub
#End Region

#Region "Methods"
    Public Sub Draw(ByRef display As Surface) Implements IScreen.Draw
        display.Blit(Background)
        display.Blit(NewGameButton)
        display.Blit(QuitGameButton)
    End Sub
    Private Sub InitializeSprites()
        ' Draw blits this first, so the buttons appear on top of it.
        Background = New Sprite(New Surface("Resources/images/menu/menubackground.jpg"), New Point(0, 0))

        Dim sc As New SurfaceCollection
        sc.Add(New Surface("Resources/images/menu/newgame.png"))
        sc.Add(New Surface("Resources/images/menu/newgame2.png"))
        NewGameButton = New AnimatedSprite(sc, New Point(580, 485))
        ' Animation is turned off, so the frame changes only when HandleMouseMotion sets it.
        NewGameButton.Animate = False

        Dim sc2 As New SurfaceCollection
        sc2.Add(New Surface("Resources/images/menu/quitgame.png"))
        sc2.Add(New Surface("Resources/images/menu/quitgame2.png"))
        QuitGameButton = New AnimatedSprite(sc2, New Point(580, 530))
        QuitGameButton.Animate = False

    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Background.Dispose()
        NewGameButton.Dispose()
        QuitGameButton.Dispose()
    End Sub

    Public Sub HandleKeyboardUp(ByVal sender As Object, ByVal e As SdlDotNet.Input.KeyboardEventArgs) Implements IScreen.HandleKeyboardUp
        ' Escape raises the same quit request as the quit button, but without the click sound.
        If e.Key = Key.Escape Then RaiseEvent RequestedQuit()
    End Sub

    Public Sub HandleMouseButtonUp(ByVal sender As Object, ByVal e As SdlDotNet.Input.MouseButtonEventArgs) Implements IScreen.HandleMouseButtonUp
        ' The new game test runs first, so if both buttons contained the point, only the new game
        ' request would be raised.
        If NewGameButton.IntersectsWith(e.Position) Then
            CommonSounds.Click.Play()
            RaiseEvent RequestedNewGame()

        ElseIf QuitGameButton.IntersectsWith(e.Position) Then
            CommonSounds.Click.Play()
            RaiseEvent RequestedQuit()

        End If
    End Sub

    Public Sub HandleMouseMotion(ByVal sender As Object, ByVal e As SdlDotNet.Input.MouseMotionEventArgs) Implements IScreen.HandleMouseMotion
        ' Both buttons are reset to idle on every move, then at most one is lit. New game wins if
        ' the pointer is over both.
        NewGameButton.Frame = 0
        QuitGameButton.Frame = 0
        If NewGameButton.IntersectsWith(e.Position) Then
            NewGameButton.Frame = 1

        ElseIf QuitGameButton.IntersectsWith(e.Position) Then
            QuitGameButton.Frame = 1
        End If
    End Sub
#End Region

End Class
