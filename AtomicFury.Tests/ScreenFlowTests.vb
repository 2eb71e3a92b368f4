Imports NUnit.Framework

<TestFixture()> _
Public Class ScreenFlowTests

    <Test()> _
    Public Sub NewGame_on_the_main_menu_opens_character_select()
        Dim game As New Game
        ' A new Game opens on the main menu with no click.
        Assert.IsInstanceOf(GetType(MainMenu), game.ScreenToDisplay)

        Click(game, NewGameButton)

        Assert.AreEqual(GameState.CharacterSelect, game.State)
        Assert.IsInstanceOf(GetType(CharacterSelect), game.ScreenToDisplay)
    End Sub

    <Test()> _
    Public Sub Escape_or_Quit_on_the_main_menu_ends_the_program()
        Dim byKey As New Game
        PressEscape(byKey)
        Assert.AreEqual(GameState.Quit, byKey.State)

        Dim byButton As New Game
        ' QuitButton is at (600, 545), just below New Game at (600, 500).
        Click(byButton, QuitButton)
        Assert.AreEqual(GameState.Quit, byButton.State)
    End Sub

    <Test()> _
    Public Sub A_click_cycles_a_leader_through_human_computer_and_not_selected()
        Dim game As New Game
        Click(game, NewGameButton)
        ' Player 1's cell twice (computer), the next cell three times (back to not selected).
        Click(game, LeaderCells(0))
        ' Clicks cycle NotSelected, Human, Computer, so two clicks make player 1's leader a
        ' computer.
        Click(game, LeaderCells(0))
        ' Three clicks take the cell through Human and Computer and back to NotSelected.
        For i As Integer = 1 To 3
            Click(game, LeaderCells(1))
        Next
        ' Cells 2 to 4 are clicked once each and become humans, which makes four picks with player
        ' 1.
        For i As Integer = 2 To 4
            Click(game, LeaderCells(i))
        Next
        ' Four picks: the start cell does nothing yet.
        Click(game, StartCell)
        Assert.AreEqual(GameState.CharacterSelect, game.State)

        ' The point (400, 500) is a sixth leader cell, outside LeaderCells; one click makes it
        ' human, the fifth pick.
        Click(game, New Drawing.Point(400, 500))
        Click(game, StartCell)

        Assert.AreEqual(GameState.Playing, game.State)
        Assert.IsInstanceOf(GetType(Gameplay), game.ScreenToDisplay)
        Assert.AreEqual(5, game.Players.Length)
        ' Players are numbered column by column. Cell 0 at x 80 comes first, then the cell at x
        ' 240, then Castro's at x 400.
        Assert.AreEqual("Bush", game.Players(0).Avatar.Name)
        Assert.IsFalse(game.Players(0).HumanControlled)
        ' The cell cycled back to not selected was left out; Castro's cell came in instead.
        Assert.AreEqual("Truman", game.Players(1).Avatar.Name)
        Assert.AreEqual("Castro", game.Players(2).Avatar.Name)
        For i As Integer = 1 To 4
            Assert.IsTrue(game.Players(i).HumanControlled)
            Assert.AreEqual(i + 1, game.Players(i).PlayerNumber)
        Next
        ' The first turn goes to player 1 even though a computer controls it.
        Assert.AreEqual(1, game.CurrentPlayerTurn)
    End Sub

    <Test()> _
    Public Sub Escape_on_character_select_returns_to_the_main_menu()
        Dim game As New Game
        Click(game, NewGameButton)

        ' Escape on character select goes back to the main menu, while on the main menu it quits.
        PressEscape(game)

        Assert.AreEqual(GameState.MainMenu, game.State)
        Assert.IsInstanceOf(GetType(MainMenu), game.ScreenToDisplay)
    End Sub

End Class
