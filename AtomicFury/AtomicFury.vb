Imports SdlDotNet.Core
Imports SdlDotNet.Graphics
Imports SdlDotNet.Input

Module AtomicFury
    Dim CurrentGame As Game
    Dim Display As Surface
    ''' <summary>
    ''' SDL and the event handlers are set up before the Game exists; this works because events are
    ''' only dispatched from PollEvents inside Run, after InitializeGame has set CurrentGame.
    ''' </summary>
    Sub Main()
        InitializeSDL()
        InitializeGame()
        Run()
    End Sub
    Private Sub InitializeSDL()
        Video.WindowCaption = "Atomic Fury v0.9.0"
        Display = Video.SetVideoMode(800, 600)

        ' The system pointer is hidden because the game draws its own cursor every frame.
        Mouse.ShowCursor = False

        ' These handlers read CurrentGame, so no event may be polled before InitializeGame has
        ' run.
        AddHandler Events.Quit, AddressOf HandleQuit
        AddHandler Events.KeyboardUp, AddressOf HandleKeyboardUp
        AddHandler Events.MouseMotion, AddressOf HandleMouseMotion
        AddHandler Events.MouseButtonUp, AddressOf HandleMouseButtonUp
    End Sub
    Private Sub HandleQuit(ByVal sender As Object, ByVal e As QuitEventArgs)
        ' The loop in Run still finishes the current frame, drawing included, before it sees this
        ' state and stops.
        CurrentGame.State = GameState.Quit
    End Sub
    Private Sub HandleKeyboardUp(ByVal sender As Object, ByVal e As KeyboardEventArgs)
        CurrentGame.ScreenToDisplay.HandleKeyboardUp(sender, e)
    End Sub
    Private Sub HandleMouseButtonUp(ByVal sender As Object, ByVal e As MouseButtonEventArgs)
        CurrentGame.ScreenToDisplay.HandleMouseButtonUp(sender, e)
    End Sub
    Private Sub HandleMouseMotion(ByVal sender As Object, ByVal e As MouseMotionEventArgs)
        CurrentGame.ScreenToDisplay.HandleMouseMotion(sender, e)
    End Sub
    Private Sub InitializeGame()
        'create new cursor
        Cursor.Instance()

        'create new Game object
        CurrentGame = New Game

    End Sub

    Private Sub Run()

        While CurrentGame.State <> GameState.Quit 'Not quit event

            'poll for mouse and key events
            ' A computer's turn runs on a timer thread and locks the Game too, so it never changes the
            ' game while its events are handled or its screen is drawn.
            SyncLock CurrentGame
                PollEvents()
            End SyncLock

            ' The cursor position is read after polling so the drawn cursor matches the newest
            ' mouse state.
            Cursor.Instance().Position = Mouse.MousePosition

            UpdateScreen()
        End While
    End Sub
    Private Sub PollEvents()
        'Poll for events, and handle the ones we care about.
        'events are processed when mouse or keyboard buttons are pressed or life events are triggered
        While Events.Poll() <> Nothing 'No nothing! Noop.

        End While
    End Sub

    Private Sub UpdateScreen()
        'draw game surface
        SyncLock CurrentGame
            CurrentGame.ScreenToDisplay.Draw(Display)
        End SyncLock

        'last draw cursor
        Cursor.Instance.Draw(Display)

        'unlock display
        Display.Unlock()

        'update screen
        Display.Update()
    End Sub
End Module
