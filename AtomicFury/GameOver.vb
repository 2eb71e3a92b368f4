' Shows the end-of-game screen. From the players array it decides whether anyone survived, names
' the surviving player as winner, and draws that player's large avatar with a message and a New
' Game button. The constructor must compute the tie flag and the winner before building the
' sprites, because the message text reads both. The input handlers only raise RequestedNewGame or
' RequestedQuit and leave switching screens to the owner.
Imports System.Drawing
Imports SdlDotNet.Graphics
Imports SdlDotNet.Graphics.Sprites

Public Class GameOver
    Implements IScreen

    Private Players() As Player
    Private NewGameButton As AnimatedSprite
    Private WinningPlayer As Player
    Private AvatarPoint As Point
    Private WinnerMessage As TextSprite
    Private MessageFont As SdlDotNet.Graphics.Font
    Private GameWasATie As Boolean

    Public Event RequestedNewGame()
    Public Event RequestedQuit()

    ''' <summary>
    ''' The winner's large avatar is drawn in the middle of the screen.
    ''' </summary>
    Public Sub New(ByVal players() As Player)
        Me.Players = players
        Me.GameWasATie = Me.CheckIfGameWasATie()
        Me.SetWinningPlayer()
        Me.AvatarPoint = New Point(320, 200)
        Me.InitializeSprites()
    End Sub

#Region "Check For GameWasATie"
    ''' <summary>
    ''' Keeps the last surviving player in array order, so with two survivors the later one wins.
    ''' When nobody is alive, WinningPlayer stays Nothing, which is why each use of it is guarded by
    ''' GameWasATie.
    ''' </summary>
    Private Sub SetWinningPlayer()
        For Each gamePlayer As Player In Players
            If Not gamePlayer.CheckIfDead Then
                WinningPlayer = gamePlayer
            End If
        Next
    End Sub

    ''' <summary>
    ''' A tie means zero survivors, not several: three dead players give True, while two living
    ''' players give False and the later of them is named winner.
    ''' </summary>
    Private Function CheckIfGameWasATie() As Boolean
        Dim StillAlive As Integer = 0
        For Each gamePlayer As Player In Players
            If Not gamePlayer.CheckIfDead Then
                StillAlive += 1
            End If
        Next
        If StillAlive = 0 Then
            Return True
        End If
        Return False
    End Function
#End Region

    Private Sub InitializeSprites()
        Dim buttonContainer As SdlDotNet.Graphics.SurfaceCollection = New SdlDotNet.Graphics.SurfaceCollection
        buttonContainer.Add(New Surface("Resources/images/menu/newgame.png"))
        buttonContainer.Add(New Surface("Resources/images/menu/newgame2.png"))
        ' Frame 0 is the normal image and frame 1 the hover image; Animate is off so the frame
        ' only changes in HandleMouseMotion.
        Me.NewGameButton = New SdlDotNet.Graphics.Sprites.AnimatedSprite(buttonContainer, New Point(580, 485))
        Me.NewGameButton.Animate = False

        Me.MessageFont = FontFactory.Plain16pt()
        Me.WinnerMessage = New TextSprite("", Me.MessageFont, Color.White, True, New Point(200, 30))

        If GameWasATie Then
            Me.WinnerMessage.Text = "Tie game! Boo!"
        Else
            Me.WinnerMessage.Text = "Player " & Me.WinningPlayer.PlayerNumber & " won! Hooray!"
        End If
    End Sub
    Public Sub Draw(ByRef display As SdlDotNet.Graphics.Surface) Implements IScreen.Draw
        display.Fill(Color.Black)
        If GameWasATie Then
        Else
            WinningPlayer.Avatar.DrawLarge(display, AvatarPoint)
        End If

        display.Blit(Me.WinnerMessage)
        display.Blit(Me.NewGameButton)
    End Sub

    Public Sub HandleKeyboardUp(ByVal sender As Object, ByVal e As SdlDotNet.Input.KeyboardEventArgs) Implements IScreen.HandleKeyboardUp
        If e.Key = SdlDotNet.Input.Key.Escape Then
            RaiseEvent RequestedQuit()
        End If
    End Sub

    Public Sub HandleMouseButtonUp(ByVal sender As Object, ByVal e As SdlDotNet.Input.MouseButtonEventArgs) Implements IScreen.HandleMouseButtonUp
        Dim clickedPoint As New Point(e.X, e.Y)
        If Me.NewGameButton.IntersectsWith(clickedPoint) Then
            CommonSounds.Click.Play()
            RaiseEvent RequestedNewGame()
        End If
    End Sub

    Public Sub HandleMouseMotion(ByVal sender As Object, ByVal e As SdlDotNet.Input.MouseMotionEventArgs) Implements IScreen.HandleMouseMotion
        Dim mousePoint As New Point(e.X, e.Y)
        ' Reset to frame 0 on every move so the button reverts once the pointer leaves it.
        Me.NewGameButton.Frame = 0
        If Me.NewGameButton.IntersectsWith(mousePoint) Then
            Me.NewGameButton.Frame = 1
        End If
    End Sub

    Public Sub Dispose() Implements System.IDisposable.Dispose
        Me.NewGameButton.Dispose()
        Me.WinnerMessage.Dispose()
        Me.MessageFont.Dispose()

        Me.Finalize()
    End Sub
End Class
