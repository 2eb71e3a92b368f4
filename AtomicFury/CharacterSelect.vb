' Runs the character selection screen: a five-by-three grid of avatars where each click cycles a
' cell through human, computer and unselected, plus a start sprite that acts only once exactly
' five cells are chosen. Selection state lives in AvatarSelected, indexed like Avatars.
' NumberOfAvatarsSelected counts the chosen cells and switches the start sprite's surface as the
' count reaches or leaves five. On a start click with five chosen, AssignAvatarsToPlayers copies
' the choices into Players before AllAvatarsSelected hands them on. Escape raises
' RequestReturnToMainMenu instead.
Imports System.Drawing
Imports SdlDotNet.Graphics
Imports SdlDotNet.Input
Imports SdlDotNet.Graphics.Sprites

Public Class CharacterSelect
  Implements IScreen

    ''' <summary>
    ''' Five players; players are numbered 1 to 5 while the array runs 0 to 4.
    ''' </summary>
    Private Players(4) As Player
    ''' <summary>
    ''' Indexed (column, row): column x sits x*160 pixels across and row y sits y*200 down, e.g.
    ''' cell (3,2) is at (480,400).
    ''' </summary>
    Private Avatars(4, 2) As Avatar
    ''' <summary>
    ''' Parallel to Avatars; a cell counts as chosen while it is Human or Computer.
    ''' </summary>
    Private AvatarSelected(4, 2) As SelectionType
    Private _numberOfAvatarsSelected As Integer = 0
    Private Property NumberOfAvatarsSelected() As Integer
        Get
            Return _numberOfAvatarsSelected
        End Get
        Set(ByVal value As Integer)
            ' The surface changes only when the count crosses 5. Going from 4 to 5 shows
            ' SelectionsCompleteSurface, and going from 5 to 4 or 5 to 6 shows
            ' AwaitingSelectionsSurface again; the count itself is never capped.
            If _numberOfAvatarsSelected = 5 And value <> 5 Then
                Me.ClickToStartSprite.Surface = Me.AwaitingSelectionsSurface
            ElseIf _numberOfAvatarsSelected <> 5 And value = 5 Then
                Me.ClickToStartSprite.Surface = Me.SelectionsCompleteSurface
            End If
            _numberOfAvatarsSelected = value
        End Set
    End Property
    Private Grid As Sprite
    Private HumanPlayerSelectedSprite As Sprite
    Private ClickToStartSprite As Sprite
    ''' <summary>
    ''' These surfaces are shared with ClickToStartSprite, and Dispose frees them directly.
    ''' </summary>
    Private ReadOnly AwaitingSelectionsSurface As Surface = New Surface("resources\Images\CharacterSelect\c2-3.jpg")
    Private ReadOnly SelectionsCompleteSurface As Surface = New Surface("resources\Images\CharacterSelect\c2-32.jpg")
    Private ComputerPlayerSelectedSprite As Sprite
    Private SelectedAvatars(4) As Avatar


    ''' <summary>
    ''' Raised only with exactly five avatars chosen, after each of the five players has been given
    ''' its avatar and control type.
    ''' </summary>
    Public Event AllAvatarsSelected(ByVal players() As Player)
    Public Event RequestReturnToMainMenu()

    ''' <summary>
    ''' Creates the character select screen
    ''' </summary>
    Public Sub New()
        InitializePlayers()
        InitializeAvatars()
        InitializeAvatarSelected()
        InitializeSprites()
    End Sub

    ''' <summary>
    ''' The start sprite shows one of the two start surfaces. The avatars handed to players stay
    ''' loaded for the game.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Me.Grid.Dispose()
        Me.HumanPlayerSelectedSprite.Dispose()
        Me.ComputerPlayerSelectedSprite.Dispose()
        Me.AwaitingSelectionsSurface.Dispose()
        Me.SelectionsCompleteSurface.Dispose()
        ' Players always holds five entries from InitializePlayers, so the predicate never sees
        ' Nothing; an avatar used by no player is disposed.
        For Each avatar As Avatar In Me.Avatars
            If Array.Find(Me.Players, Function(p) p.Avatar Is avatar) Is Nothing Then avatar.Dispose()
        Next
    End Sub

    Private Sub InitializePlayers()
        For playerNumber As Integer = 0 To 4
            Me.Players(playerNumber) = New Player(playerNumber + 1)
            ' Every player starts as human; AssignAvatarsToPlayers sets the real value before the
            ' players leave this screen.
            Me.Players(playerNumber).HumanControlled = True
        Next
    End Sub
    Private Sub InitializeAvatarSelected()
        For x As Integer = 0 To 4
            For y As Integer = 0 To 2
                Me.AvatarSelected(x, y) = SelectionType.NotSelected
            Next
        Next

    End Sub
    Private Sub InitializeAvatars()
        Me.Avatars(0, 0) = New Avatar("Bush", "Resources\images\CharacterSelect\c1-1.jpg", New Point(0, 0))
        Me.Avatars(1, 0) = New Avatar("Truman", "Resources\images\CharacterSelect\c1-2.jpg", New Point(160, 0))
        Me.Avatars(2, 0) = New Avatar("Eisenhower", "Resources\images\CharacterSelect\c1-3.jpg", New Point(320, 0))
        Me.Avatars(3, 0) = New Avatar("JFK", "Resources\images\CharacterSelect\c1-4.jpg", New Point(480, 0))
        Me.Avatars(4, 0) = New Avatar("Nixon", "Resources\images\CharacterSelect\c1-5.jpg", New Point(640, 0))
        Me.Avatars(0, 1) = New Avatar("Gorbachev", "Resources\images\CharacterSelect\c2-1.jpg", New Point(0, 200))
        Me.Avatars(1, 1) = New Avatar("Andropov", "Resources\images\CharacterSelect\c2-2.jpg", New Point(160, 200))
        Me.Avatars(2, 1) = New Avatar("notanavatar", "Resources\images\CharacterSelect\c2-3.jpg", New Point(320, 200))
        Me.Avatars(3, 1) = New Avatar("Putin", "Resources\images\CharacterSelect\c2-4.jpg", New Point(480, 200))
        Me.Avatars(4, 1) = New Avatar("Stalin", "Resources\images\CharacterSelect\c2-5.jpg", New Point(640, 200))
        Me.Avatars(0, 2) = New Avatar("Hitler", "Resources\images\CharacterSelect\c3-1.jpg", New Point(0, 400))
        Me.Avatars(1, 2) = New Avatar("Churchill", "Resources\images\CharacterSelect\c3-2.jpg", New Point(160, 400))
        Me.Avatars(2, 2) = New Avatar("Castro", "Resources\images\CharacterSelect\c3-3.jpg", New Point(320, 400))
        Me.Avatars(3, 2) = New Avatar("Osama", "Resources\images\CharacterSelect\c3-4.jpg", New Point(480, 400))
        Me.Avatars(4, 2) = New Avatar("Sadam", "Resources\images\CharacterSelect\c3-5.jpg", New Point(640, 400))
    End Sub
    Private Sub InitializeSprites()
        Me.Grid = New Sprite(New Surface("Resources\images\CharacterSelect\grid.png"), New Point(0, 0))
        Me.HumanPlayerSelectedSprite = New Sprite(New Surface("Resources\images\CharacterSelect\HumanPlayer.png"))
        Me.ComputerPlayerSelectedSprite = New Sprite(New Surface("Resources\images\CharacterSelect\ComputerPlayer.png"))
        ' Placed at (320,200), the same spot as grid cell (2,1), which is built from the same
        ' image. Clicks are tested against this sprite first, so that cell acts as the start
        ' button.
        Me.ClickToStartSprite = New Sprite(Me.AwaitingSelectionsSurface, New Point(320, 200))
    End Sub
   
    ''' <summary>
    ''' Drawn back to front: the avatars, then a human or computer marker over each chosen cell,
    ''' then the start sprite, and the grid image last on top.
    ''' </summary>
    Public Sub Draw(ByRef display As Surface) Implements IScreen.Draw
        For Each avatar As Avatar In Me.Avatars
            avatar.DrawLarge(display)
        Next
        For x As Integer = 0 To 4
            For y As Integer = 0 To 2
                If Me.AvatarSelected(x, y) = SelectionType.Human Then
                    display.Blit(Me.HumanPlayerSelectedSprite, Me.Avatars(x, y).LargeSprite.Position)
                ElseIf Me.AvatarSelected(x, y) = SelectionType.Computer Then
                    display.Blit(Me.ComputerPlayerSelectedSprite, Me.Avatars(x, y).LargeSprite.Position)
                End If
            Next
        Next
        display.Blit(Me.ClickToStartSprite)
        display.Blit(Me.Grid)
    End Sub
    Public Sub HandleKeyboardUp(ByVal sender As Object, ByVal e As KeyboardEventArgs) Implements IScreen.HandleKeyboardUp
        If e.Key = Key.Escape Then
            RaiseEvent RequestReturnToMainMenu()
        End If

    End Sub
    Public Sub HandleMouseButtonUp(ByVal sender As Object, ByVal e As MouseButtonEventArgs) Implements IScreen.HandleMouseButtonUp
        Dim clickPoint As Point = New Point(e.X, e.Y)
        ' The start sprite is tested first, so a click inside it never reaches the avatar cells;
        ' with fewer or more than five cells chosen it does nothing.
        If Me.ClickToStartSprite.IntersectsWith(clickPoint) Then
            If Me.NumberOfAvatarsSelected = 5 Then
                AssignAvatarsToPlayers()
                RaiseEvent AllAvatarsSelected(Me.Players)
            End If

        Else
            For x As Integer = 0 To 4
                For y As Integer = 0 To 2
                    If Me.Avatars(x, y).LargeSprite.IntersectsWith(clickPoint) Then
                        ' Each click cycles a cell NotSelected, Human, Computer, NotSelected; only
                        ' entering and leaving the unselected state changes the count.
                        If Me.AvatarSelected(x, y) = SelectionType.NotSelected Then
                            Me.AvatarSelected(x, y) = SelectionType.Human
                            Me.NumberOfAvatarsSelected += 1
                        ElseIf Me.AvatarSelected(x, y) = SelectionType.Human Then
                            Me.AvatarSelected(x, y) = SelectionType.Computer
                        Else
                            Me.AvatarSelected(x, y) = SelectionType.NotSelected
                            Me.NumberOfAvatarsSelected -= 1
                        End If
                        ' Checked after every cell click: while the count is five, grid cell (2,1)
                        ' is rebuilt at the same spot from the image SelectionsCompleteSurface
                        ' uses.
                        If Me.NumberOfAvatarsSelected = 5 Then
                            Me.Avatars(2, 1) = New Avatar("notanavatar", "resources\Images\CharacterSelect\c2-32.jpg", New Point(320, 200))
                        End If
                        ' Exit For leaves only the row loop; the remaining columns are still
                        ' tested against the click.
                        Exit For
                    End If
                Next
            Next

            End If

    End Sub
    ''' <summary>
    ''' Cells are scanned column by column (x outer, y inner), so player numbers follow that order:
    ''' choosing (0,2) and (1,0) gives player 1 the (0,2) avatar and player 2 the (1,0) one. It is
    ''' called only when exactly five cells are chosen, so currentPlayerNumber ends at 5 and stays
    ''' inside Players.
    ''' </summary>
    Private Sub AssignAvatarsToPlayers()
        Dim currentPlayerNumber As Integer = 0
        For x As Integer = 0 To 4
            For y As Integer = 0 To 2
                If Me.AvatarSelected(x, y) <> SelectionType.NotSelected Then
                    Me.Players(currentPlayerNumber).Avatar = Me.Avatars(x, y)
                    If Me.AvatarSelected(x, y) = SelectionType.Computer Then
                        Me.Players(currentPlayerNumber).HumanControlled = False
                    Else
                        Me.Players(currentPlayerNumber).HumanControlled = True
                    End If
                    currentPlayerNumber += 1
                End If
            Next
        Next
    End Sub

   
    ''' <summary>
    ''' Mouse movement has no effect on this screen.
    ''' </summary>
    Public Sub HandleMouseMotion(ByVal sender As Object, ByVal e As MouseMotionEventArgs) Implements IScreen.HandleMouseMotion
    End Sub
End Class
