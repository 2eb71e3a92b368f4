Imports System.Timers
Imports SdlDotNet.Input
Imports SdlDotNet.Graphics


Partial Public Class Game

#Region " Variables "

    Public State As GameState = GameState.MainMenu
    Public ScreenToDisplay As IScreen
    ''' <summary>
    ''' Indices run 0 to 4. AdvanceCurrentPlayerTurnIndex wraps after 4, so the array size and that
    ''' wrap must change together.
    ''' </summary>
    Public Players(4) As Player                     ' There are always five players
    Private CurrentPlayerTurnIndex As Integer = 0    ' Array index, so first player = index of 0
    Private WithEvents GameplayScreen As Gameplay
    ''' <summary>
    ''' The interval is 2000 ms. System.Timers.Timer raises Elapsed on a thread-pool thread, not on
    ''' the thread running the game loop.
    ''' </summary>
    Private WithEvents AITimer As New System.Timers.Timer(2000)

#End Region

#Region "Properties"

    Public ReadOnly Property CurrentPlayerTurn() As Integer
        Get
            Return CurrentPlayerTurnIndex + 1   ' Player turns start at 1 instead of 0
        End Get
    End Property

    Public ReadOnly Property CurrentPlayer() As Player
        Get
            Return Me.Players(CurrentPlayerTurnIndex)
        End Get
    End Property

#End Region

#Region "Game Logic"

    ''' <summary>
    ''' Ends the current player's turn and starts the next player's turn.
    ''' </summary>
    ''' <remarks>
    ''' Whenever a player is dead, the turn is skipped to the "next" player.
    ''' </remarks>
    Public Sub EndTurn()

        ' Game over is checked first. With at least two players alive, the skip loop below always
        ' reaches a living player and cannot spin forever.
        If Not Me.CheckForGameOver() Then

            Me.AdvanceCurrentPlayerTurnIndex()

            While CurrentPlayer.CheckIfDead
                Me.AdvanceCurrentPlayerTurnIndex()
            End While

            GameplayScreen.SetPlayerTurn(CurrentPlayer)

            ' Start the timer if needed; timer will force AI to take
            ' a turn.  We don't want the AI take far too long to play.
            If Not CurrentPlayer.HumanControlled Then AITimer.Start()

        Else
            Me.DisplayGameOverScreen()
        End If

    End Sub

    ''' <summary>
    ''' Takes the first action whose condition holds, in this order: bomb, launch, anti-missile,
    ''' anti-aircraft, arm a missile, deploy a bomber, a propaganda roll, else build. Each called
    ''' method ends the turn.
    ''' </summary>
    Private Sub ComputerTurn()

        If Me.CurrentPlayer.CanBomb Then

            Dim playerIndex As Integer = Me.RandomOpponentIndex()
            Me.Bomb(CurrentPlayer, CurrentPlayer.BestAvailableWarheadToBomb, Me.Players(playerIndex).Cities.RandomCity, Players(playerIndex))

        ElseIf Me.CurrentPlayer.CanLaunchMissile() Then

            Dim playerIndex As Integer = Me.RandomOpponentIndex()
            Me.LaunchMissile(CurrentPlayer, CurrentPlayer.BestAvailableWarheadToLaunch, Me.Players(playerIndex).Cities.RandomCity, Players(playerIndex))

        ElseIf Me.CurrentPlayer.Inventory.AntiMissile > 0 And Not CurrentPlayer.AntiMissileDeployed Then

            Me.DeployAntiMissile(Me.CurrentPlayer)

        ElseIf Me.CurrentPlayer.Inventory.AntiAircraft > 0 And Not CurrentPlayer.AntiAircraftDeployed Then

            Me.DeployAntiAircraft(Me.CurrentPlayer)

        ElseIf Me.CurrentPlayer.MissileDeployed = MissileAndWarheadTypes.None And Me.CurrentPlayer.BestAvailableMissileToDeploy <> MissileAndWarheadTypes.None Then

            Me.DeployMissile(Me.CurrentPlayer, Me.CurrentPlayer.BestAvailableMissileToDeploy)

        ElseIf Not Me.CurrentPlayer.BomberDeployed And Me.CurrentPlayer.Inventory.Bombers > 0 Then

            Me.DeployBomber(Me.CurrentPlayer)

        ElseIf RandomNumberProvider.CheckIfChanceOccurs(30) Then

            Dim playerIndex As Integer = Me.RandomOpponentIndex()
            Me.Propaganda(CurrentPlayer, Me.Players(playerIndex).Cities.RandomCity, Me.Players(playerIndex))

        Else
            Me.Build(CurrentPlayer)
        End If

    End Sub

    ''' <summary>
    ''' A living player other than the current one, picked at random. Should a hit in flight have
    ''' left none, any of the five slots, 0 to 4, is picked, and the turn's end then ends the game.
    ''' </summary>
    Private Function RandomOpponentIndex() As Integer
        Dim opponents As New List(Of Integer)
        For index As Integer = 0 To 4
            If index <> CurrentPlayerTurnIndex And Not Players(index).CheckIfDead Then opponents.Add(index)
        Next
        If opponents.Count = 0 Then Return RandomNumberProvider.GetRandomNumber(0, 4)
        Return opponents(RandomNumberProvider.GetRandomNumber(0, opponents.Count - 1))
    End Function

    ''' <summary>
    ''' Counts living players. One or zero left both end the game.
    ''' </summary>
    Public Function CheckForGameOver() As Boolean

        Dim count As Integer = 0

        For Each p As Player In Players
            If Not p.CheckIfDead Then count = count + 1
        Next

        If count > 1 Then
            Return False
        Else
            Return True
        End If

    End Function

    Private Sub AdvanceCurrentPlayerTurnIndex()

        ' Whenever someone dies, their player is still in the 
        ' array, so you need to some players in the array have
        ' died and/or some are missing.

        Me.CurrentPlayerTurnIndex += 1
        ' Wraps from the fifth slot back to the first, 4 to 0.
        If Me.CurrentPlayerTurnIndex > 4 Then Me.CurrentPlayerTurnIndex = 0

    End Sub

#End Region

#Region "Screen Flow"

    Public Sub New()

        ' Shared images load before the first screen exists, so no screen is the first to pay for
        ' them.
        Me.PreLoadRequiredItems()

        Me.DisplayMainMenuScreen()

    End Sub

    ''' <summary>
    ''' Loads important objects into RAM so that they don't cause
    ''' performance issues during gameplay.
    ''' </summary>
    ''' <remarks>
    ''' Loading large image objects can cause some jitter in
    ''' the game. Therefore, it's important to load them beforehand.
    ''' 
    ''' Image objects are loaded by making a call to their
    ''' container (usually an instance object). This call initializes
    ''' the instance and thus loads the images into memory.
    ''' 
    ''' The specific examples implemented in here are important types
    ''' of images that are used all the time such as the nuclear
    ''' explosion.
    ''' </remarks>
    Private Sub PreLoadRequiredItems()
        ' Only the side effect matters here. Calling Instance constructs CommonSurfaces and loads
        ' every frame.
        CommonSurfaces.Instance()
    End Sub

    ''' <summary>
    ''' Displays the main menu.
    ''' </summary>
    ''' <remarks>
    ''' Responsible for changing to the main menu screen during
    ''' various points in the game.  This method simply houses
    ''' a simple command of getting an instance of the MainMenu
    ''' screen and assigning it to readily accessible object.
    ''' </remarks>
    Private Sub DisplayMainMenuScreen()

        ' Each screen change disposes the outgoing screen first. On the very first call
        ' ScreenToDisplay is still Nothing, so nothing is disposed.
        Me.DisposeOfCurrentScreen()

        Me.State = GameState.MainMenu

        Dim menu As New MainMenu
        AddHandler menu.RequestedQuit, AddressOf Me.Quit
        AddHandler menu.RequestedNewGame, AddressOf DisplayCharacterSelectScreen

        Me.ScreenToDisplay = menu

    End Sub

    Private Sub DisplayCharacterSelectScreen()

        Me.DisposeOfCurrentScreen()
        Me.State = GameState.CharacterSelect

        Dim characterSelect As New CharacterSelect
        AddHandler characterSelect.AllAvatarsSelected, AddressOf Me.StartNewGame
        AddHandler characterSelect.RequestReturnToMainMenu, AddressOf DisplayMainMenuScreen

        Me.ScreenToDisplay = characterSelect

    End Sub

    Private Sub DisplayGameOverScreen()

        Me.DisposeOfCurrentScreen()

        Me.State = GameState.GameOver

        ' A new-game request from game over goes to character select, not to the main menu.
        Dim gameOver As New GameOver(Me.Players)
        AddHandler gameOver.RequestedQuit, AddressOf Me.Quit
        AddHandler gameOver.RequestedNewGame, AddressOf DisplayCharacterSelectScreen

        Me.ScreenToDisplay = gameOver

    End Sub

    Private Sub DisposeOfCurrentScreen()
        If Me.ScreenToDisplay IsNot Nothing Then Me.ScreenToDisplay.Dispose()
    End Sub

    ''' <summary>
    ''' Starts a new game of Atomic Fury.
    ''' </summary>
    ''' <remarks>
    ''' Creates a fresh instance of the Gameplay screen.
    ''' </remarks>
    Private Sub StartNewGame(ByVal players As Player())

        ' Players is replaced before the Gameplay screen is built from this array. The first
        ' element is handed in as the player who starts, so the turn index starts there too, also
        ' in a game begun after another.
        Me.Players = players
        Me.CurrentPlayerTurnIndex = 0

        Me.DisposeOfCurrentScreen()

        Me.GameplayScreen = New Gameplay(players, players(0))
        ' Gameplay events
        AddHandler Me.GameplayScreen.Build, AddressOf Me.Build
        ' Each Gameplay event routes to the same method the computer player calls, so human and
        ' computer turns share one code path.
        AddHandler GameplayScreen.Propaganda, AddressOf Me.Propaganda
        AddHandler GameplayScreen.DeployMissile, AddressOf Me.DeployMissile
        AddHandler GameplayScreen.LaunchMissile, AddressOf Me.LaunchMissile
        AddHandler GameplayScreen.MissileDestroyedByAntiMissile, AddressOf Me.MissileDestroyedByAntiMissile
        AddHandler GameplayScreen.DeployAntiMissile, AddressOf Me.DeployAntiMissile
        AddHandler GameplayScreen.DeployAntiAircraft, AddressOf Me.DeployAntiAircraft
        AddHandler GameplayScreen.DeployBomber, AddressOf Me.DeployBomber
        AddHandler GameplayScreen.Bomb, AddressOf Me.Bomb

        Me.ScreenToDisplay = Me.GameplayScreen
        Me.State = GameState.Playing

        ' Start the timer if needed; timer will force AI to take
        ' a turn.  We don't want the AI take far too long to play.
        If Not CurrentPlayer.HumanControlled Then AITimer.Start()


    End Sub

    Private Sub Quit()
        ' Only records the request. Leaving the loop is up to whoever reads State.
        Me.State = GameState.Quit
    End Sub

#End Region

#Region "Player Choices"

    Public Sub DeployAntiAircraft(ByRef player As Player)
        player.AntiAircraftDeployed = True
        GameplayScreen.AddCurrentPlayerMessageToInformation("deployed anti-aircraft.")
        Me.EndTurn()
    End Sub

    Public Sub DeployAntiMissile(ByRef player As Player)
        player.AntiMissileDeployed = True
        GameplayScreen.AddCurrentPlayerMessageToInformation("deployed anti-missile.")
        Me.EndTurn()
    End Sub

    ''' <summary>
    ''' Both sides lose one unit: the owner a bomber and the defender an anti-aircraft, and both
    ''' deployed flags are cleared. No turn ends here.
    ''' </summary>
    Public Sub BomberDestroyedByAntiAircraft(ByRef defendingPlayer As Player, ByRef bomberOwner As Player)
        bomberOwner.BomberDeployed = False
        bomberOwner.DeployedBomber = Nothing
        bomberOwner.Inventory.Bombers -= 1

        defendingPlayer.Inventory.AntiAircraft -= 1
        defendingPlayer.AntiAircraftDeployed = False

        GameplayScreen.AddTextToInformationWindow("Bomber destroyed by anti-aircraft!")
    End Sub

    ''' <summary>
    ''' Consumes one anti-missile and clears its deployment. The turn is not ended here.
    ''' </summary>
    Public Sub MissileDestroyedByAntiMissile(ByRef defendingPlayer As Player)
        defendingPlayer.Inventory.AntiMissile -= 1
        defendingPlayer.AntiMissileDeployed = False

        GameplayScreen.AddTextToInformationWindow("Missile destroyed by anti-missile!")
    End Sub

    Public Sub LaunchMissile(ByRef player As Player, ByVal warheadType As MissileAndWarheadTypes, ByRef targetCity As City, ByRef targetPlayer As Player)

        ' The warhead is charged by the type passed in, while the missile is charged by the type
        ' previously armed in MissileDeployed.
        Me.UsedWarhead(player, warheadType)

        ' This must run before MissileDeployed is reset to None below, because after the reset no
        ' missile count would be reduced.
        If player.MissileDeployed = MissileAndWarheadTypes.ExtraLarge Then
            player.Inventory.ExtraLargeMissiles -= 1
        ElseIf player.MissileDeployed = MissileAndWarheadTypes.Large Then
            player.Inventory.LargeMissiles -= 1
        ElseIf player.MissileDeployed = MissileAndWarheadTypes.Medium Then
            player.Inventory.MediumMissiles -= 1
        ElseIf player.MissileDeployed = MissileAndWarheadTypes.Small Then
            player.Inventory.SmallMissiles -= 1
        End If

        Dim damage As Integer = WarheadDamageProvider.CalculateDamage(warheadType)

        ' Damage is rolled now and carried by the missile, so the later hit lands with this value.
        GameplayScreen.CreateMissile(player.CommandCenter.Position, targetCity, targetPlayer, damage)

        player.MissileDeployed = MissileAndWarheadTypes.None
        GameplayScreen.AddCurrentPlayerMessageToInformation("has fired!.")
        Me.EndTurn()

    End Sub

    Public Sub Bomb(ByRef player As Player, ByVal warheadType As MissileAndWarheadTypes, ByRef targetCity As City, ByRef targetPlayer As Player)

        Me.UsedWarhead(player, warheadType)

        Dim damage As Integer = WarheadDamageProvider.CalculateDamage(warheadType)

        ' DeployedBomber must already be set. Only a warhead is consumed, and the bomber stays in
        ' inventory.
        player.DeployedBomber.BombTarget(targetPlayer, targetCity, damage)
        GameplayScreen.AddCurrentPlayerMessageToInformation("is bombing!")
        Me.EndTurn()

    End Sub

    Public Sub DeployMissile(ByRef player As Player, ByVal type As MissileAndWarheadTypes)
        CurrentPlayer.MissileDeployed = type
        GameplayScreen.AddCurrentPlayerMessageToInformation("deployed a missile!")
        Me.EndTurn()
    End Sub

    Public Sub Propaganda(ByRef player As Player, ByRef targetCity As City, ByRef targetPlayer As Player)

        GameplayScreen.AddCurrentPlayerMessageToInformation("is broadcasting!")

        ' Determine number of people that leave target possibly weight the calculation
        If targetCity.Health > 0 Then

            Dim numberOfPeople As Integer = 0

            ' A draw of 1-4 takes 50% of health, 5-34 takes 30%, 35-59 takes 20%, 60-84 takes 10%,
            ' and 85-100 takes none before the variation.
            Dim numericValue As Integer = RandomNumberProvider.GetRandomNumber(1, 100)

            If numericValue < 5 Then
                ' The Double product is rounded to Integer on assignment. For example, health 80
                ' at 30% gives 24.
                numberOfPeople = (targetCity.Health * (50 / 100))
            ElseIf numericValue < 35 Then
                numberOfPeople = (targetCity.Health * (30 / 100))
            ElseIf numericValue < 60 Then
                numberOfPeople = (targetCity.Health * (20 / 100))
            ElseIf numericValue < 85 Then
                numberOfPeople = (targetCity.Health * (10 / 100))
            End If

            ' Adds -5 to 5 inclusive, so 24 becomes 19 to 29. When no share was taken, the result
            ' is the variation alone.
            Dim variation As Integer = RandomNumberProvider.GetRandomNumber(-5, 5)
            numberOfPeople += variation

            ' Only a positive count starts a migration toward a random city of the broadcaster.
            ' The message below is written either way.
            If numberOfPeople > 0 Then
                GameplayScreen.CreatePlayerMigration(targetCity, player.Cities.RandomCity, numberOfPeople)
            End If

            GameplayScreen.AddTextToInformationWindow(numberOfPeople & " left Player " & targetPlayer.PlayerNumber & "!")

        End If


        ' Runs even when the target city has no health left, so such a broadcast still uses the
        ' turn.
        Me.EndTurn()

    End Sub

    Public Sub Build(ByRef player As Player)

        ' One roll of 1 to 3 is reused for every item built this turn. Medium and small sizes get
        ' one extra, so a roll of 2 becomes 3.
        Dim numberToAdd As Integer = RandomNumberProvider.GetRandomNumber(1, 3)

        ' Small Warheads
        If RandomNumberProvider.CheckIfChanceOccurs(20) Then
            ' Defences arrive on 20 in 100 turns, then split evenly between anti-missile and
            ' anti-aircraft.
            If RandomNumberProvider.CheckIfChanceOccurs(50) Then
                player.Inventory.AntiMissile += numberToAdd
            Else
                player.Inventory.AntiAircraft += numberToAdd
            End If
        End If

        ' Bombers
        If RandomNumberProvider.CheckIfChanceOccurs(15) Then
            player.Inventory.Bombers += numberToAdd
        End If


        ' Missiles / Warheads
        If RandomNumberProvider.CheckIfChanceOccurs(70) Then

            ' Each size is rolled independently. If every roll fails, the fallback below still
            ' adds small or medium missiles, so passing the 70 check always adds something.
            Dim builtMissile As Boolean = False

            ' Build missiles
            If RandomNumberProvider.CheckIfChanceOccurs(35) Then
                builtMissile = True
                player.Inventory.ExtraLargeMissiles += numberToAdd
            End If
            If RandomNumberProvider.CheckIfChanceOccurs(55) Then
                builtMissile = True
                player.Inventory.LargeMissiles += numberToAdd
            End If
            If RandomNumberProvider.CheckIfChanceOccurs(60) Then
                builtMissile = True
                player.Inventory.MediumMissiles += numberToAdd + 1             ' Boost of 1
            End If
            If RandomNumberProvider.CheckIfChanceOccurs(60) Then
                builtMissile = True
                player.Inventory.SmallMissiles += numberToAdd + 1             ' Boost of 1
            End If

            If Not builtMissile Then
                If RandomNumberProvider.CheckIfChanceOccurs(65) Then
                    player.Inventory.SmallMissiles += numberToAdd
                Else
                    player.Inventory.MediumMissiles += numberToAdd
                End If
            End If

        End If

        ' Missiles / Warheads
        If RandomNumberProvider.CheckIfChanceOccurs(70) Then

            ' Uses the same scheme as missiles but rolls separately, so missiles and warheads need
            ' not come in matching sizes.
            Dim builtWarhead As Boolean = False

            ' Build warheads
            If RandomNumberProvider.CheckIfChanceOccurs(35) Then
                builtWarhead = True
                player.Inventory.ExtraLargeWarheads += numberToAdd
            End If
            If RandomNumberProvider.CheckIfChanceOccurs(55) Then
                builtWarhead = True
                player.Inventory.LargeWarheads += numberToAdd
            End If
            If RandomNumberProvider.CheckIfChanceOccurs(60) Then
                builtWarhead = True
                player.Inventory.MediumWarheads += numberToAdd + 1             ' Boost of 1
            End If
            If RandomNumberProvider.CheckIfChanceOccurs(60) Then
                builtWarhead = True
                player.Inventory.SmallWarheads += numberToAdd + 1             ' Boost of 1
            End If

            If Not builtWarhead Then

                If RandomNumberProvider.CheckIfChanceOccurs(65) Then
                    player.Inventory.SmallWarheads += numberToAdd
                Else
                    player.Inventory.MediumWarheads += numberToAdd
                End If

            End If

        End If

        ' End turn
        GameplayScreen.AddCurrentPlayerMessageToInformation("is building.")
        Me.EndTurn()

    End Sub

    ''' <summary>
    ''' A type of None changes no count.
    ''' </summary>
    Private Sub UsedWarhead(ByRef player As Player, ByVal warheadType As MissileAndWarheadTypes)
        If warheadType = MissileAndWarheadTypes.ExtraLarge Then
            player.Inventory.ExtraLargeWarheads -= 1
        ElseIf warheadType = MissileAndWarheadTypes.Large Then
            player.Inventory.LargeWarheads -= 1
        ElseIf warheadType = MissileAndWarheadTypes.Medium Then
            player.Inventory.MediumWarheads -= 1
        ElseIf warheadType = MissileAndWarheadTypes.Small Then
            player.Inventory.SmallWarheads -= 1
        End If
    End Sub

    ''' <summary>
    ''' Leaves every city at zero health except the first player's first city, which is set to 10.
    ''' </summary>
    Private Sub TEST_MAKE_GAME_OVER_WINNER()
        For Each player As Player In Players
            For Each city As City In player.Cities.cities
                city.Health = 0
            Next
        Next

        Me.Players(0).Cities.cities(0).Health = 10
    End Sub

#End Region

#Region "Timer"

    Private Sub AITimer_Elapsed(ByVal sender As Object, ByVal e As ElapsedEventArgs) Handles AITimer.Elapsed

        ' Stopped before the turn is played because the timer repeats by default. EndTurn starts
        ' it again when the next player is a computer. The game loop holds this Game while it
        ' handles events and draws, so the turn waits for both.
        SyncLock Me
            AITimer.Stop()
            ComputerTurn()
        End SyncLock

    End Sub

#End Region

End Class
