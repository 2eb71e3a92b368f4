' Runs the in-game screen: it draws the board, routes mouse clicks either to target picking or to
' the menu, and turns menu clicks into events that the owner answers with game logic. Launch, bomb
' and propaganda clicks only arm a target mode in SelectingTarget; the next click on a city then
' raises the matching event with the stored warhead. Missiles, migrations and explosions are kept
' in one list and drawn each frame until their NoLongerInUse event removes and disposes them.
' SetPlayerTurn swaps the current player and resets the target mode, the inventory panel and the
' menu.
Imports System.Drawing
Imports SdlDotNet.Graphics
Imports SdlDotNet.Graphics.Sprites

Public Class Gameplay
    Implements IScreen

#Region "Events"
    Public Event Build(ByRef player As Player)
    Public Event Propaganda(ByRef player As Player, ByRef targetCity As City, ByRef targetPlayer As Player)
    Public Event DeployMissile(ByRef player As Player, ByVal type As MissileAndWarheadTypes)
    Public Event DeployBomber(ByRef player As Player)
    Public Event DeployAntiAircraft(ByRef player As Player)
    Public Event DeployAntiMissile(ByRef player As Player)
    Public Event LaunchMissile(ByRef player As Player, ByVal warheadType As MissileAndWarheadTypes, ByRef targetCity As City, ByRef targetPlayer As Player)
    Public Event Bomb(ByRef player As Player, ByVal warheadType As MissileAndWarheadTypes, ByRef targetCity As City, ByRef targetPlayer As Player)
    Public Event MissileDestroyedByAntiMissile(ByRef defendingPlayer As Player)

#End Region

#Region "Flags"
    ''' <summary>
    ''' Backing field for SelectingTarget; set it through the property so the cursor shape stays in
    ''' step.
    ''' </summary>
    Private _selectingTarget As TargetSelectionType
#End Region

#Region "Variables and Objects"
    Private Players() As Player
    Private CurrentPlayer As Player

    ''' <summary>
    ''' Warhead picked on the menu, held until a city is clicked and then passed with LaunchMissile
    ''' or Bomb.
    ''' </summary>
    Private SelectedWarhead As MissileAndWarheadTypes


    ' Sprites
    Private Background As Sprite

    Private PlayerTurnMessage As TextSprite

    ' Fonts
    Private NormalFont As SdlDotNet.Graphics.Font

    ' Information and Objects
    Private AvatarPositions() As Point
    Private CurrentPlayerAvatarPosition As Point
    Private InformationMessages As MultilineMessageBox
    Private InventoryDisplay As InventoryDisplayPanel

    ' Dynamic, moving objects
    Private TemporaryDrawableEntities As List(Of ITemporaryDrawableEntity)


    ' Menu
    Private WithEvents Menu As GameplayMenuContainer
#End Region

#Region "Constructor"
    ''' <summary>
    ''' The current player's medium avatar sits in the bottom panel beside the menu; each player's
    ''' small avatar stands beside that player's command center, in player order.
    ''' </summary>
    Public Sub New(ByVal players() As Player, ByVal currentPlayer As Player)
        Me.Players = players
        Me.CurrentPlayer = currentPlayer
        Me.NormalFont = FontFactory.Plain16pt()
        Me.TemporaryDrawableEntities = New List(Of ITemporaryDrawableEntity)
        Me.InventoryDisplay = New InventoryDisplayPanel

        Me.CurrentPlayerAvatarPosition = New Point(10, 480)
        ' Indexed by position in Players, so Draw can place at most five players; a sixth would
        ' index past this array.
        Me.AvatarPositions = New Point() {New Point(360, 195), New Point(10, 10), New Point(680, 120), New Point(700, 385), New Point(115, 385)}

        ' Order matters: the font must exist before InitializeSprites, and the turn message and
        ' Menu created here must exist before SetPlayerTurn writes to them.
        Me.InitializeSprites()
        Me.InitializeUserInterface()
        Me.SetPlayerTurn(currentPlayer)
    End Sub
#End Region

#Region "Draw Function"
    Public Sub Draw(ByRef display As SdlDotNet.Graphics.Surface) Implements IScreen.Draw
        ' Any exception stops the rest of this frame's drawing and is discarded here, so the next
        ' frame starts over from the background.
        Try
            display.Blit(Background)
            display.Blit(PlayerTurnMessage)
            Me.InformationMessages.Draw(display)

            ' Draw me
            CurrentPlayer.Avatar.DrawMedium(display, CurrentPlayerAvatarPosition)

            ' if I'm a person, draw things relevent to me!
            If CurrentPlayer.HumanControlled Then
                Me.InventoryDisplay.Draw(display)
                Me.Menu.Draw(display)
            End If

            ' Draw everyone else
            For i As Integer = 0 To Me.Players.Length - 1
                Me.Players(i).Avatar.DrawSmall(display, AvatarPositions(i))
            Next

            For Each gamePlayer As Player In Players
                gamePlayer.Cities.Draw(display)
                gamePlayer.CommandCenter.Draw(display)
            Next

            ' DrawBomber
            For Each gamePlayer As Player In Players
                If Not gamePlayer.DeployedBomber Is Nothing Then
                    gamePlayer.DeployedBomber.Draw(display)
                End If
            Next


            ' Draw anything temporary on the screen (like missiles, explosions, etc
            For counter As Integer = 0 To TemporaryDrawableEntities.Count - 1
                If Not TemporaryDrawableEntities(counter) Is Nothing Then
                    TemporaryDrawableEntities(counter).Draw(display)
                End If
            Next
        Catch ex As Exception

        End Try
    End Sub
#End Region

#Region "Public Subs and Functions"
    ''' <summary>
    ''' Clears any half-finished target choice first, which also restores the standard cursor. It
    ''' then points the turn message, inventory panel and menu at the new player.
    ''' </summary>
    Public Sub SetPlayerTurn(ByRef newCurrentPlayer As Player)
        Me.SelectingTarget = TargetSelectionType.None
        Me.CurrentPlayer = newCurrentPlayer

        Me.PlayerTurnMessage.Text = "Player " & newCurrentPlayer.PlayerNumber & "'s turn."

        ' Set information in inventory
        InventoryDisplay.ShowInventory(newCurrentPlayer.Inventory)
        ' Show Menu
        Me.Menu.ShowMenuForPlayer(newCurrentPlayer)

    End Sub
    Public Sub AddTextToInformationWindow(ByVal text As String)
        InformationMessages.AddTextToBuffer(text)
    End Sub
    ''' <summary>
    ''' Prefixes the current player's number: with player 2 and the text "built a city", the buffer
    ''' gets "Player 2 built a city".
    ''' </summary>
    Public Sub AddCurrentPlayerMessageToInformation(ByVal text As String)
        InformationMessages.AddTextToBuffer("Player " & Me.CurrentPlayer.PlayerNumber & " " & text)
    End Sub
#End Region

#Region "Private Subs and Functions"
#Region "Object and Sprite Initialization"
    Private Sub InitializeSprites()
        Me.Background = New Sprite(New Surface("Resources\images\game\GameBackground.jpg"), New Point(0, 0))
        Me.PlayerTurnMessage = New TextSprite("", Me.NormalFont, Color.White, True, New Point(10, 453))
    End Sub
    Public Sub InitializeUserInterface()
        ' Created with the player known at construction; SetPlayerTurn later calls
        ' ShowMenuForPlayer to switch it.
        Me.Menu = New GameplayMenuContainer(New Point(155, 460), Me.CurrentPlayer)

        Me.InformationMessages = New MultilineMessageBox(New Point(450, 460))

        ' should show current
        InventoryDisplay.ShowInventory(CurrentPlayer.Inventory)
    End Sub
    ''' <summary>
    ''' The missile reports back through four events. Its explosion spawns a nuclear explosion
    ''' entity, a dud writes a message, an anti-missile kill is relayed outward, and NoLongerInUse
    ''' takes it off the list.
    ''' </summary>
    Public Sub CreateMissile(ByVal startPosition As Point, ByVal targetCity As City, ByRef targetPlayer As Player, ByVal amountOfDamageToDo As Integer)
        Dim missile As New Missile(startPosition, targetPlayer, targetCity, amountOfDamageToDo)
        AddHandler missile.NoLongerInUse, AddressOf RemoveTemporaryEntity
        AddHandler missile.Explosion, AddressOf CreateNuclearExplosion
        AddHandler missile.MissileWasADud, AddressOf MissileWasADud
        AddHandler missile.MissileDestroyedByAntiMissile, AddressOf MissileDestroyedByAntiMissileDefense
        Me.TemporaryDrawableEntities.Add(missile)
    End Sub
    Public Sub CreatePlayerMigration(ByRef startCity As City, ByVal destinationCity As City, ByVal numberOfPeople As Integer)
        Dim migration As New PopulationMigration(startCity, destinationCity, numberOfPeople)
        AddHandler migration.NoLongerInUse, AddressOf RemoveTemporaryEntity
        Me.TemporaryDrawableEntities.Add(migration)
    End Sub
    Public Sub CreateNuclearExplosion(ByVal position As Point)
        Dim explosion As New NuclearExplosion(position)
        AddHandler explosion.NoLongerInUse, AddressOf RemoveTemporaryEntity
        Me.TemporaryDrawableEntities.Add(explosion)
    End Sub
    Public Sub CreateExplosion(ByVal position As Point)
        Dim explosion As New Explosion(position)
        AddHandler explosion.NoLongerInUse, AddressOf RemoveTemporaryEntity
        Me.TemporaryDrawableEntities.Add(explosion)
    End Sub
#End Region

#Region "User Interface Subs"
    ''' <summary>
    ''' Every assignment also sets the shared cursor: the standard pointer for None and the target
    ''' pointer for any selection mode.
    ''' </summary>
    Private Property SelectingTarget() As TargetSelectionType
        Get
            Return Me._selectingTarget
        End Get
        Set(ByVal value As TargetSelectionType)
            If value = TargetSelectionType.None Then
                Cursor.Instance.Status = Cursor.PointerType.Standard
            Else
                Cursor.Instance.Status = Cursor.PointerType.Target
            End If
            Me._selectingTarget = value
        End Set
    End Property
    ''' <summary>
    ''' Raises the event for the armed mode and leaves SelectingTarget unchanged, so the mode stays
    ''' armed until SetPlayerTurn clears it; with None, nothing is raised.
    ''' </summary>
    Private Sub TargetSelected(ByRef targetPlayer As Player, ByRef targetCity As City)
        If SelectingTarget = TargetSelectionType.LaunchingMissile Then
            RaiseEvent LaunchMissile(CurrentPlayer, SelectedWarhead, targetCity, targetPlayer)
        ElseIf SelectingTarget = TargetSelectionType.LaunchingBomber Then
            RaiseEvent Bomb(CurrentPlayer, SelectedWarhead, targetCity, targetPlayer)
        ElseIf SelectingTarget = TargetSelectionType.Propaganda Then
            RaiseEvent Propaganda(CurrentPlayer, targetCity, targetPlayer)
        End If
    End Sub
#End Region

#Region "Alert When Missile is a Dud"
    Private Sub MissileWasADud(ByRef sender As Missile)
        Me.InformationMessages.AddTextToBuffer("Missile was a dud!")
    End Sub
#End Region

#Region "Alert When Missile is destroyed by Anti-Missile defense"
    ''' <summary>
    ''' Passes the missile's report on as this screen's own MissileDestroyedByAntiMissile event for
    ''' whoever handles Gameplay's events.
    ''' </summary>
    Private Sub MissileDestroyedByAntiMissileDefense(ByRef defendingPlayer As Player)
        RaiseEvent MissileDestroyedByAntiMissile(defendingPlayer)
    End Sub
#End Region

#Region "Respond to Removal and Object Resource Management Functions"
    ''' <summary>
    ''' Called by an entity's NoLongerInUse event; the entity is disposed after it leaves the list,
    ''' so Draw no longer touches it.
    ''' </summary>
    Private Sub RemoveTemporaryEntity(ByRef entity As ITemporaryDrawableEntity)
        Me.TemporaryDrawableEntities.Remove(entity)
        entity.Dispose()
    End Sub

#End Region

#End Region

#Region "Dispose and event-handlers"
    Public Sub Dispose() Implements System.IDisposable.Dispose
        Me.NormalFont.Dispose()

        Me.PlayerTurnMessage.Dispose()

        Me.Background.Dispose()
    End Sub
    Public Sub HandleKeyboardUp(ByVal sender As Object, ByVal e As SdlDotNet.Input.KeyboardEventArgs) Implements IScreen.HandleKeyboardUp
    End Sub

    ' Handles mouse events
    Public Sub HandleMouseButtonUp(ByVal sender As Object, ByVal e As SdlDotNet.Input.MouseButtonEventArgs) Implements IScreen.HandleMouseButtonUp
        ' Clicks during a computer player's turn are ignored, matching Draw, which only shows the
        ' menu to human players.
        If CurrentPlayer.HumanControlled Then
            If SelectingTarget <> TargetSelectionType.None Then
                ' Yeah, you probably have this code downstairs. But I don't. So put it here
                For Each gamePlayer As Player In Me.Players
                    For Each playerCity As City In gamePlayer.Cities.cities
                        ' The first city hit, in player order and then city order, is the target,
                        ' and Return keeps the click from also reaching the menu. A click that
                        ' hits no city falls through to the menu, and the target mode stays armed.
                        If playerCity.IntersectsWithPoint(e.Position) Then
                            TargetSelected(gamePlayer, playerCity)
                            Return
                        End If
                    Next
                Next
            End If
            Me.Menu.HandleMouseButtonUp(sender, e)
        End If
    End Sub

    Public Sub HandleMouseMotion(ByVal sender As Object, ByVal e As SdlDotNet.Input.MouseMotionEventArgs) Implements IScreen.HandleMouseMotion
        ' Passed to the menu on every turn, even when the menu is not drawn for a computer player.
        Me.Menu.HandleMouseMotion(sender, e)
    End Sub
#End Region

#Region "Menu Buttons"
    ''' <summary>
    ''' Bombing and launching only store the warhead and arm a target mode; the actual event waits
    ''' for a city click in HandleMouseButtonUp.
    ''' </summary>
    Private Sub Menu_ClickedBombButton(ByVal warheadType As MissileAndWarheadTypes) Handles Menu.ClickedBombButton
        Me.SelectedWarhead = warheadType
        Me.SelectingTarget = TargetSelectionType.LaunchingBomber
    End Sub
    ''' <summary>
    ''' Build and deploy buttons need no target, so they raise their events straight away for the
    ''' current player.
    ''' </summary>
    Private Sub Menu_ClickedBuildButton() Handles Menu.ClickedBuildButton
        RaiseEvent Build(CurrentPlayer)
    End Sub
    Private Sub Menu_ClickedDeployAntiAircraft() Handles Menu.ClickedDeployAntiAircraft
        RaiseEvent DeployAntiAircraft(CurrentPlayer)
    End Sub
    Private Sub Menu_ClickedDeployAntiMissile() Handles Menu.ClickedDeployAntiMissile
        RaiseEvent DeployAntiMissile(CurrentPlayer)
    End Sub
    Private Sub Menu_ClickedDeployBomber() Handles Menu.ClickedDeployBomber
        RaiseEvent DeployBomber(CurrentPlayer)
    End Sub
    Private Sub Menu_ClickedDeployMissile(ByVal missileType As MissileAndWarheadTypes) Handles Menu.ClickedDeployMissile
        RaiseEvent DeployMissile(CurrentPlayer, missileType)
    End Sub
    Private Sub Menu_ClickedLaunchMissile(ByVal warheadType As MissileAndWarheadTypes) Handles Menu.ClickedLaunchMissile
        Me.SelectedWarhead = warheadType
        Me.SelectingTarget = TargetSelectionType.LaunchingMissile
    End Sub
    ''' <summary>
    ''' Propaganda needs a target but no warhead, so SelectedWarhead is left as it was.
    ''' </summary>
    Private Sub Menu_ClickedPropagandaButton() Handles Menu.ClickedPropagandaButton
        Me.SelectingTarget = TargetSelectionType.Propaganda
    End Sub

#End Region

End Class
