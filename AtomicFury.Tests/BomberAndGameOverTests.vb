Imports NUnit.Framework
Imports SdlDotNet.Graphics.Sprites

<TestFixture()> _
Public Class BomberAndGameOverTests

    Private Shared Function WinnerMessage(ByVal game As Game) As String
        Dim field As Reflection.FieldInfo = GetType(GameOver).GetField("WinnerMessage", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        Return CType(field.GetValue(game.ScreenToDisplay), TextSprite).Text
    End Function

    <Test()> _
    Public Sub A_bomber_deployed_from_the_menu_bombs_a_picked_city()
        Dim game As Game = StartGame()
        Dim attacker As Player = game.Players(0)
        Dim target As City = game.Players(1).Cities.cities(0)
        attacker.Inventory.Bombers = 1
        attacker.Inventory.SmallWarheads = 1
        PassRound(game)

        ' MenuRow(2) is the point (165, 517), the third row down from 467 in 25-pixel steps.
        Click(game, MenuRow(2))     ' Deploy Weapon
        Click(game, MenuRow(4))     ' Bomber
        Assert.IsTrue(attacker.BomberDeployed)
        Assert.IsNotNull(attacker.DeployedBomber)
        ' Deploying the bomber ends player 1's turn, so the turn moves on to player 2 at once.
        Assert.AreEqual(2, game.CurrentPlayerTurn)

        ' A second round brings player 1 back to a start menu that now offers the Bomb! row, since
        ' the bomber is deployed.
        PassRound(game)
        Dim warheadsBefore As Integer = attacker.Inventory.SmallWarheads
        Click(game, MenuRow(4))     ' Bomb!
        Click(game, MenuRow(0))     ' Small Warhead
        ClickCity(game, target)
        ' The warhead is taken from stock as soon as the city is picked, before any damage lands.
        Assert.AreEqual(warheadsBefore - 1, attacker.Inventory.SmallWarheads)

        ' The damage does not land during the click, so the test polls for up to the default 10
        ' seconds.
        Assert.IsTrue(WaitUntil(Function() target.Health < 100))
        ' One small warhead takes 15 to 20, so a city at 100 ends at 80 to 85.
        Assert.That(target.Health, [Is].InRange(80, 85))
    End Sub

    <Test()> _
    Public Sub A_bomber_over_a_deployed_anti_aircraft_is_shot_down_and_both_sides_lose_a_unit()
        Dim game As Game = StartGame()
        Dim attacker As Player = game.Players(0)
        Dim defender As Player = game.Players(1)
        attacker.Inventory.Bombers = 1
        attacker.Inventory.MediumWarheads = 1
        ' Two are stocked so that one left over shows exactly one anti-aircraft was spent.
        defender.Inventory.AntiAircraft = 2
        ' Game methods are called directly, skipping the menus, so neither player needs to pass a
        ' round first.
        game.DeployBomber(attacker)
        game.DeployAntiAircraft(defender)

        game.Bomb(attacker, MissileAndWarheadTypes.Medium, defender.Cities.cities(2), defender)

        Assert.IsTrue(WaitUntil(Function() attacker.DeployedBomber Is Nothing))
        Assert.IsFalse(attacker.BomberDeployed)
        Assert.AreEqual(0, attacker.Inventory.Bombers)
        Assert.AreEqual(1, defender.Inventory.AntiAircraft)
        Assert.IsFalse(defender.AntiAircraftDeployed)
        ' The city keeps full health because the bomber was shot down before its warhead did any
        ' damage.
        Assert.AreEqual(100, defender.Cities.cities(2).Health)
    End Sub

    <Test()> _
    Public Sub With_one_player_left_the_game_ends_naming_the_winner_and_New_Game_starts_over()
        Dim game As Game = StartGame()
        ' Player 1 builds first, so player 2 holds the turn when every other player's cities are
        ' destroyed.
        Click(game, MenuRow(0))
        ' Indexes 0, 2, 3 and 4 are players 1, 3, 4 and 5, which leaves only index 1, player 2.
        For Each loser As Integer In New Integer() {0, 2, 3, 4}
            DestroyCities(game.Players(loser))
        Next

        ' Player 2's build ends a turn, and that is when the game finds only one player left.
        Click(game, MenuRow(0))

        Assert.AreEqual(GameState.GameOver, game.State)
        Assert.AreEqual("Player 2 won! Hooray!", WinnerMessage(game))

        ' The game over screen has its New Game button at the same point as the main menu's.
        Click(game, NewGameButton)
        Assert.AreEqual(GameState.CharacterSelect, game.State)
        For Each cell As Drawing.Point In LeaderCells
            Click(game, cell)
        Next
        Click(game, StartCell)
        ' The new game starts on player 1's turn, though the last one ended on player 2's.
        Assert.AreEqual(GameState.Playing, game.State)
        Assert.AreEqual(1, game.CurrentPlayerTurn)
        Click(game, MenuRow(0))
        Assert.AreEqual(2, game.CurrentPlayerTurn)
    End Sub

    <Test()> _
    Public Sub With_no_player_left_the_game_is_a_tie_and_Escape_quits()
        Dim game As Game = StartGame()
        For Each gamePlayer As Player In game.Players
            DestroyCities(gamePlayer)
        Next

        ' Ending a turn with every player's cities destroyed gives a tie rather than a winner.
        Click(game, MenuRow(0))

        Assert.AreEqual("Tie game! Boo!", WinnerMessage(game))
        PressEscape(game)
        Assert.AreEqual(GameState.Quit, game.State)
    End Sub

End Class
