' Switches one screen area between a start menu and four submenus, all built at the same position
' for the same player. Drawing and mouse input go only to the menu held in CurrentMenu, so just
' one menu is on screen and clickable at a time. Start-menu clicks either swap CurrentMenu to a
' submenu or are re-raised as this class's own events. Submenu choices are re-raised outward, and
' every submenu cancel returns to the start menu. ShowMenuForPlayer refreshes all five menus and
' resets to the start menu.
Imports SdlDotNet.Input
Imports SdlDotNet.Graphics
Imports System.Drawing

Public Class GameplayMenuContainer
  Private Position As Point

  Private WithEvents StartMenu As StartMenu
  Private WithEvents DeployWeaponMenu As DeployWeaponMenu
  Private WithEvents DeployDefenseMenu As DeployDefenseMenu
  Private WithEvents LaunchMissileMenu As LaunchMissileMenu
  Private WithEvents BombMenu As BombMenu

  ''' <summary>
  ''' Shared target of Draw and both mouse handlers; only the event handlers below and
  ''' ShowMenuForPlayer reassign it, and always to one of the five menu fields.
  ''' </summary>
  Private CurrentMenu As IMenu

   Public Event ClickedBuildButton()
   Public Event ClickedPropagandaButton()
   Public Event ClickedDeployMissile(ByVal missileType As MissileAndWarheadTypes)
   Public Event ClickedLaunchMissile(ByVal warheadType As MissileAndWarheadTypes)
   Public Event ClickedBombButton(ByVal warheadType As MissileAndWarheadTypes)
   Public Event ClickedDeployAntiMissile()
   Public Event ClickedDeployAntiAircraft()
   Public Event ClickedDeployBomber()

   Public Sub New(ByVal position As Point, ByVal player As Player)
      Me.Position = position

      ' Assigning to the WithEvents fields hooks up the Handles clauses below, so each menu's
      ' events reach this class from construction on.
      StartMenu = New StartMenu(position, player)
      DeployWeaponMenu = New DeployWeaponMenu(position, player)
      DeployDefenseMenu = New DeployDefenseMenu(position, player)
      LaunchMissileMenu = New LaunchMissileMenu(position, player)
      BombMenu = New BombMenu(position, player)

      ' Start at the top-level menu; the submenus are reachable only through start-menu clicks.
      CurrentMenu = StartMenu
   End Sub

  Public Sub Draw(ByRef display As Surface)
    CurrentMenu.Draw(display)
  End Sub

  ''' <summary>
  ''' Relabels and hides buttons in every menu, not just the current one, so a later switch to any
  ''' submenu already reflects this player; then returns to the start menu.
  ''' </summary>
  Public Sub ShowMenuForPlayer(ByRef player As Player)
    StartMenu.ShowMenuForPlayer(player)
    DeployWeaponMenu.ShowMenuForPlayer(player)
    DeployDefenseMenu.ShowMenuForPlayer(player)
    LaunchMissileMenu.ShowMenuForPlayer(player)
    BombMenu.ShowMenuForPlayer(player)

    CurrentMenu = StartMenu
  End Sub

  Public Sub HandleMouseButtonUp(ByVal sender As Object, ByVal e As SdlDotNet.Input.MouseButtonEventArgs)
    CurrentMenu.HandleMouseButtonUp(sender, e)
  End Sub

  Public Sub HandleMouseMotion(ByVal sender As Object, ByVal e As SdlDotNet.Input.MouseMotionEventArgs)
    CurrentMenu.HandleMouseMotion(sender, e)
  End Sub

   ''' <summary>
   ''' Bomb, launch, defense and weapon buttons navigate inside the container, while build and
   ''' propaganda are passed out for the caller to handle.
   ''' </summary>
   Private Sub StartMenu_ClickedBombButton() Handles StartMenu.ClickedBombButton
      CurrentMenu = BombMenu
   End Sub

   Private Sub StartMenu_ClickedLaunchMissileButton() Handles StartMenu.ClickedLaunchMissileButton
      CurrentMenu = LaunchMissileMenu
   End Sub

   Private Sub StartMenu_ClickedBuildButton() Handles StartMenu.ClickedBuildButton
      RaiseEvent ClickedBuildButton()
   End Sub

   Private Sub StartMenu_ClickedDeployDefenseButton() Handles StartMenu.ClickedDeployDefenseButton
      CurrentMenu = DeployDefenseMenu
   End Sub

   Private Sub StartMenu_ClickedDeployWeaponButton() Handles StartMenu.ClickedDeployWeaponButton
      CurrentMenu = DeployWeaponMenu
   End Sub

   Private Sub StartMenu_ClickedPropagandaButton() Handles StartMenu.ClickedPropagandaButton
      RaiseEvent ClickedPropagandaButton()
   End Sub

   ''' <summary>
   ''' A submenu choice is passed outward but CurrentMenu is left unchanged, so the same submenu
   ''' stays shown until cancel or ShowMenuForPlayer.
   ''' </summary>
   Private Sub DeployWeaponMenu_ClickedBomberButton() Handles DeployWeaponMenu.ClickedBomberButton
      RaiseEvent ClickedDeployBomber()
   End Sub

   Private Sub DeployWeaponMenu_ClickedCancelButton() Handles DeployWeaponMenu.ClickedCancelButton
      CurrentMenu = StartMenu
   End Sub

   Private Sub DeployDefenseMenu_ClickedAntiAircraftButton() Handles DeployDefenseMenu.ClickedAntiAircraftButton
      RaiseEvent ClickedDeployAntiAircraft()
   End Sub

   Private Sub DeployDefenseMenu_ClickedAntiMissileButton() Handles DeployDefenseMenu.ClickedAntiMissileButton
      RaiseEvent ClickedDeployAntiMissile()
   End Sub

   Private Sub DeployDefenseMenu_ClickedCancelButton() Handles DeployDefenseMenu.ClickedCancelButton
      CurrentMenu = StartMenu
   End Sub

   Private Sub LaunchMissileMenu_ClickedCancelButton() Handles LaunchMissileMenu.ClickedCancelButton
      CurrentMenu = StartMenu
   End Sub

   Private Sub DeployWeaponMenu_ClickedMissileButton(ByVal missileType As MissileAndWarheadTypes) Handles DeployWeaponMenu.ClickedMissileButton
      RaiseEvent ClickedDeployMissile(missileType)
   End Sub

   ''' <summary>
   ''' The launch menu's warhead choice surfaces under a different name, ClickedLaunchMissile,
   ''' carrying the same type value.
   ''' </summary>
   Private Sub LaunchMissileMenu_ClickedWarheadButton(ByVal warheadType As MissileAndWarheadTypes) Handles LaunchMissileMenu.ClickedWarheadButton
      RaiseEvent ClickedLaunchMissile(warheadType)
   End Sub

   Private Sub BombMenu_ClickedCancelButton() Handles BombMenu.ClickedCancelButton
      CurrentMenu = StartMenu
   End Sub

   Private Sub BombMenu_ClickedWarheadButton(ByVal warheadType As MissileAndWarheadTypes) Handles BombMenu.ClickedWarheadButton
      RaiseEvent ClickedBombButton(warheadType)
   End Sub
End Class
