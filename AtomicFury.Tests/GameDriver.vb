Imports System.Drawing
Imports SdlDotNet.Input

''' <summary>
''' Drives a Game the way AtomicFury.vb does: every click and key goes to the Game's current
''' screen. Points are the places of the menus and cells that the screens lay out.
''' </summary>
Friend Module GameDriver

    Friend ReadOnly NewGameButton As New Point(600, 500)
    Friend ReadOnly QuitButton As New Point(600, 545)
    Friend ReadOnly StartCell As New Point(400, 300)
    ''' <summary>
    ''' Five leader cells; players are numbered column by column, so these become players 1 to 5.
    ''' </summary>
    Friend ReadOnly LeaderCells() As Point = {New Point(80, 100), New Point(80, 300), New Point(240, 100), New Point(560, 100), New Point(720, 100)}

    ''' <summary>
    ''' Rows of the gameplay menus, which all start at (155, 460) and stand 25 pixels apart.
    ''' </summary>
    Friend Function MenuRow(ByVal row As Integer) As Point
        Return New Point(165, 467 + row * 25)
    End Function

    Friend Sub Click(ByVal game As Game, ByVal point As Point)
        game.ScreenToDisplay.HandleMouseButtonUp(Nothing, New MouseButtonEventArgs(point))
    End Sub

    Friend Sub PressEscape(ByVal game As Game)
        game.ScreenToDisplay.HandleKeyboardUp(Nothing, New KeyboardEventArgs(Key.Escape))
    End Sub

    Friend Sub ClickCity(ByVal game As Game, ByVal city As City)
        Click(game, New Point(city.Position.X + 5, city.Position.Y + 5))
    End Sub

    ''' <summary>
    ''' Starts a game from the main menu with five human players, player 1 a computer if asked.
    ''' </summary>
    Friend Function StartGame(Optional ByVal firstPlayerIsComputer As Boolean = False) As Game
        Dim game As New Game
        Click(game, NewGameButton)
        For Each cell As Point In LeaderCells
            Click(game, cell)
        Next
        If firstPlayerIsComputer Then Click(game, LeaderCells(0))
        Click(game, StartCell)
        Return game
    End Function

    ''' <summary>
    ''' Players build until player 1's turn comes again, so its menus are shown anew for its
    ''' inventory.
    ''' </summary>
    Friend Sub PassRound(ByVal game As Game)
        Do
            Click(game, MenuRow(0))
        Loop Until game.CurrentPlayerTurn = 1
    End Sub

    Friend Function WaitUntil(ByVal condition As Func(Of Boolean), Optional ByVal seconds As Integer = 10) As Boolean
        Dim deadline As DateTime = DateTime.Now.AddSeconds(seconds)
        While Not condition() AndAlso DateTime.Now < deadline
            Threading.Thread.Sleep(20)
        End While
        Return condition()
    End Function

    Friend Function TotalHealth(ByVal game As Game) As Integer
        Dim total As Integer = 0
        For Each gamePlayer As Player In game.Players
            For Each playerCity As City In gamePlayer.Cities.cities
                total += playerCity.Health
            Next
        Next
        Return total
    End Function

    Friend Sub DestroyCities(ByVal gamePlayer As Player)
        For Each playerCity As City In gamePlayer.Cities.cities
            playerCity.Health = 0
        Next
    End Sub

End Module
