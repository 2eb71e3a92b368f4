Imports NUnit.Framework

<TestFixture()> _
Public Class GameplayTests

    ''' <summary>
    ''' Sums all eleven counts, so a build that adds any kind of item at all makes the total
    ''' positive.
    ''' </summary>
    Private Shared Function InventoryTotal(ByVal inventory As Inventory) As Integer
        With inventory
            Return .SmallMissiles + .MediumMissiles + .LargeMissiles + .ExtraLargeMissiles + .SmallWarheads + .MediumWarheads + .LargeWarheads + .ExtraLargeWarheads + .AntiMissile + .AntiAircraft + .Bombers
        End With
    End Function

    <Test()> _
    Public Sub Build_passes_the_turn_and_grows_the_inventory()
        Dim game As Game = StartGame()
        ' Building ends player 1's turn.
        Click(game, MenuRow(0))
        Assert.AreEqual(2, game.CurrentPlayerTurn)

        ' A build may by chance add nothing, so player 1 builds once a round for a few rounds.
        Dim rounds As Integer = 1
        ' With rounds starting at 1, the loop runs at most nine PassRounds. The first one starts
        ' on player 2 and gives player 1 no build; each later one starts on player 1 and includes
        ' its build.
        While InventoryTotal(game.Players(0).Inventory) = 0 And rounds < 10
            PassRound(game)
            rounds += 1
        End While
        Assert.Greater(InventoryTotal(game.Players(0).Inventory), 0)
    End Sub

    <Test()> _
    Public Sub Propaganda_moves_people_from_the_picked_city_to_the_broadcaster()
        Dim game As Game = StartGame()
        Dim target As City = game.Players(1).Cities.cities(0)

        ' A broadcast may by chance move nobody; then the next player broadcasts at the same city.
        For attempt As Integer = 1 To 10
            ' MenuRow(1) is the Propaganda row of the start menu, and each click is made by
            ' whichever player holds the turn.
            Click(game, MenuRow(1))
            ClickCity(game, target)
            ' The city's health is read right after the click, so the people have already left the
            ' city by the time the click returns.
            If target.Health < 100 Then Exit For
        Next

        Assert.Less(target.Health, 100)
        ' The people arrive at the broadcaster's city, so no health is lost on the way.
        Assert.IsTrue(WaitUntil(Function() TotalHealth(game) = 2500))
    End Sub

    <Test()> _
    Public Sub A_missile_is_deployed_from_the_menu_and_launched_at_a_picked_city()
        Dim game As Game = StartGame()
        Dim attacker As Player = game.Players(0)
        Dim target As City = game.Players(1).Cities.cities(0)
        ' Five of each covers all four attempts, each of which spends one missile and one warhead.
        attacker.Inventory.SmallMissiles = 5
        attacker.Inventory.SmallWarheads = 5

        ' A missile may be a dud, so player 1 fires again until one lands.
        For attempt As Integer = 1 To 4
            ' PassRound always clicks at least once, so from player 1's turn it runs a full round
            ' of five builds, player 1's included, and shows player 1's menus anew.
            PassRound(game)
            Click(game, MenuRow(2))     ' Deploy Weapon
            Click(game, MenuRow(0))     ' Small Missile
            Assert.AreEqual(MissileAndWarheadTypes.Small, attacker.MissileDeployed)
            ' Setting MissileDeployed to any type other than None also sets the command center's
            ' flag.
            Assert.IsTrue(attacker.CommandCenter.MissileDeployed)
            Assert.AreEqual(2, game.CurrentPlayerTurn)

            PassRound(game)
            Dim warheadsBefore As Integer = attacker.Inventory.SmallWarheads
            Click(game, MenuRow(5))     ' Launch Missile!
            Click(game, MenuRow(0))     ' Small Warhead
            ClickCity(game, target)
            Assert.AreEqual(warheadsBefore - 1, attacker.Inventory.SmallWarheads)
            ' A launch clears the deployed missile, so each attempt has to deploy again.
            Assert.AreEqual(MissileAndWarheadTypes.None, attacker.MissileDeployed)
            ' DudChance is 10 percent, so four duds in a row come about once in 10,000 runs.
            If WaitUntil(Function() target.Health < 100, 3) Then Exit For
        Next

        ' One small warhead takes 15 to 20.
        Assert.That(target.Health, [Is].InRange(80, 85))
    End Sub

    <Test()> _
    Public Sub A_deployed_anti_missile_destroys_an_incoming_missile()
        Dim game As Game = StartGame()
        Dim attacker As Player = game.Players(0)
        Dim defender As Player = game.Players(1)
        defender.Inventory.AntiMissile = 1
        game.DeployAntiMissile(attacker)
        game.DeployAntiMissile(defender)
        Assert.IsTrue(defender.CommandCenter.AntiMissileDeployed)

        attacker.Inventory.LargeWarheads = 1
        attacker.Inventory.LargeMissiles = 1
        ' The missile is set as deployed directly, without a menu or a turn.
        attacker.MissileDeployed = MissileAndWarheadTypes.Large
        game.LaunchMissile(attacker, MissileAndWarheadTypes.Large, defender.Cities.cities(0), defender)
        Assert.AreEqual(0, attacker.Inventory.LargeMissiles)

        ' The missile's arrival checks the target's anti-missile before any dud or damage roll, so
        ' this branch is taken every time.
        Assert.IsTrue(WaitUntil(Function() defender.Inventory.AntiMissile = 0))
        Assert.IsFalse(defender.AntiMissileDeployed)
        ' The destroyed missile never reaches the city's health.
        Assert.AreEqual(100, defender.Cities.cities(0).Health)
    End Sub

    <Test()> _
    Public Sub Defenses_are_deployed_from_the_menu()
        Dim game As Game = StartGame()
        Dim defender As Player = game.Players(0)
        defender.Inventory.AntiAircraft = 1
        defender.Inventory.AntiMissile = 1
        ' A round is passed so that the start menu is shown anew with the defenses now in stock.
        PassRound(game)

        Click(game, MenuRow(3))     ' Deploy Defense
        Click(game, MenuRow(0))     ' Anti-Aircraft
        Assert.IsTrue(defender.AntiAircraftDeployed)
        Assert.AreEqual(2, game.CurrentPlayerTurn)

        PassRound(game)
        Click(game, MenuRow(3))
        Click(game, MenuRow(1))     ' Anti-Missile
        Assert.IsTrue(defender.AntiMissileDeployed)
        ' The AntiMissileDeployed setter copies the value to the command center as well.
        Assert.IsTrue(defender.CommandCenter.AntiMissileDeployed)
    End Sub

    <Test()> _
    Public Sub Cancel_in_each_submenu_returns_to_the_start_menu()
        Dim game As Game = StartGame()
        Dim gamePlayer As Player = game.Players(0)
        With gamePlayer.Inventory
            ' One item of each kind puts every submenu row on player 1's start menu.
            .SmallMissiles = 1 : .SmallWarheads = 1 : .AntiAircraft = 1 : .Bombers = 1
        End With
        gamePlayer.MissileDeployed = MissileAndWarheadTypes.Small
        ' Writing the field directly marks the bomber deployed without creating a Bomber.
        gamePlayer._bomberDeployed = True
        PassRound(game)

        ' Deploy Weapon, Deploy Defense, Bomb! and Launch Missile!, each with its Cancel row.
        For Each rows() As Integer In New Integer()() {New Integer() {2, 5}, New Integer() {3, 2}, New Integer() {4, 3}, New Integer() {5, 4}}
            Click(game, MenuRow(rows(0)))
            Click(game, MenuRow(rows(1)))
        Next
        ' Cancelling never ends the turn, so player 1 still holds it after all four submenus.
        Assert.AreEqual(1, game.CurrentPlayerTurn)

        Click(game, MenuRow(0))     ' Build, back on the start menu
        Assert.AreEqual(2, game.CurrentPlayerTurn)
    End Sub

    <Test()> _
    Public Sub A_computer_player_takes_its_turn_by_itself()
        ' Clicking player 1's cell a second time makes that leader a computer.
        Dim game As Game = StartGame(firstPlayerIsComputer:=True)
        Assert.AreEqual(1, game.CurrentPlayerTurn)

        ' The game loop holds the Game while it draws; the computer's turn waits for it.
        SyncLock game
            Threading.Thread.Sleep(2500)
            ' While the test holds the lock on the Game, the computer's turn cannot finish.
            Assert.AreEqual(1, game.CurrentPlayerTurn)
        End SyncLock
        Assert.IsTrue(WaitUntil(Function() game.CurrentPlayerTurn = 2, 5))
    End Sub

    <Test()> _
    Public Sub Turns_pass_over_dead_players()
        Dim game As Game = StartGame()
        DestroyCities(game.Players(1))

        ' Player 2 has no cities left, so ending player 1's turn moves past player 2 to player 3.
        Click(game, MenuRow(0))

        Assert.AreEqual(3, game.CurrentPlayerTurn)
    End Sub

End Class
