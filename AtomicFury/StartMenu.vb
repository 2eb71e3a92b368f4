' Shows a column of six text buttons 25 pixels apart, each stored in a dictionary under a string
' key. Mouse motion turns a visible button red while the cursor is over it and white otherwise.
' Releasing a mouse button raises the click event for every visible button under the cursor.
' ShowMenuForPlayer shows or hides the four action buttons according to the player's capabilities.
Imports System.Drawing
Imports SdlDotNet.Graphics
Imports SdlDotNet.Input
Imports SdlDotNet.Graphics.Sprites

Public Class StartMenu
    Implements IMenu

    Private Position As Point
    ''' <summary>
    ''' These keys link each sprite in AllSprites to the event raised when it is clicked, so a key
    ''' must match between InitializeSprites and HandleMouseButtonUp.
    ''' </summary>
    Private BuildButtonKey As String = "build"
    Private PropagandaButtonKey As String = "propaganda"
    Private DeployWeaponButtonKey As String = "deploy weapon"
    Private DeployDefenseButtonKey As String = "deploy defense"
    Private BombButtonKey As String = "bomb"
    Private LaunchMissileButtonKey As String = "launch missile"

    Private AllSprites As Dictionary(Of String, Sprite)

    Private NormalFont As SdlDotNet.Graphics.Font = FontFactory.Plain16pt()

    Public Event ClickedBuildButton()
    Public Event ClickedPropagandaButton()
    Public Event ClickedLaunchMissileButton()
    Public Event ClickedDeployWeaponButton()
    Public Event ClickedDeployDefenseButton()
    Public Event ClickedBombButton()

    Public Sub New(ByVal position As Point, ByVal player As Player)
        Me.Position = position
        InitializeSprites()
        ShowMenuForPlayer(player)
    End Sub

    Private Sub InitializeSprites()
        AllSprites = New Dictionary(Of String, Sprite)
        ' Each button sits 25 pixels below the previous one. For example, a Position of (10,20)
        ' places the buttons at Y = 20, 45, 70, 95, 120 and 145.
        AllSprites.Add(BuildButtonKey, New TextSprite("Build", NormalFont, Color.White, True, Position))
        AllSprites.Add(PropagandaButtonKey, New TextSprite("Propaganda", NormalFont, Color.White, True, New Point(Position.X, Position.Y + 25)))
        AllSprites.Add(DeployWeaponButtonKey, New TextSprite("Deploy Weapon", NormalFont, Color.White, True, New Point(Position.X, Position.Y + 50)))
        AllSprites.Add(DeployDefenseButtonKey, New TextSprite("Deploy Defense", NormalFont, Color.White, True, New Point(Position.X, Position.Y + 75)))
        AllSprites.Add(BombButtonKey, New TextSprite("Bomb!", NormalFont, Color.White, True, New Point(Position.X, Position.Y + 100)))
        AllSprites.Add(LaunchMissileButtonKey, New TextSprite("Launch Missile!", NormalFont, Color.White, True, New Point(Position.X, Position.Y + 125)))
    End Sub

    Public Sub Draw(ByRef display As SdlDotNet.Graphics.Surface) Implements IDrawableEntity.Draw
        For Each s As Sprite In AllSprites.Values
            display.Blit(s)
        Next
    End Sub

    Public Sub HandleMouseButtonUp(ByVal sender As Object, ByVal e As MouseButtonEventArgs) Implements IMenu.HandleMouseButtonUp
        For Each kvp As KeyValuePair(Of String, Sprite) In AllSprites
            ' Hidden buttons stay in the dictionary, so the Visible test is what keeps them from
            ' raising events.
            If kvp.Value.Visible And kvp.Value.IntersectsWith(e.Position) Then
                If kvp.Key = BuildButtonKey Then
                    RaiseEvent ClickedBuildButton()
                ElseIf kvp.Key = PropagandaButtonKey Then
                    RaiseEvent ClickedPropagandaButton()
                ElseIf kvp.Key = DeployWeaponButtonKey Then
                    RaiseEvent ClickedDeployWeaponButton()
                ElseIf kvp.Key = DeployDefenseButtonKey Then
                    RaiseEvent ClickedDeployDefenseButton()
                ElseIf kvp.Key = BombButtonKey Then
                    RaiseEvent ClickedBombButton()
                ElseIf kvp.Key = LaunchMissileButtonKey Then
                    RaiseEvent ClickedLaunchMissileButton()
                End If
            End If
        Next
    End Sub

    Public Sub HandleMouseMotion(ByVal sender As Object, ByVal e As MouseMotionEventArgs) Implements IMenu.HandleMouseMotion
        ' Every entry is created as a TextSprite in InitializeSprites, which lets the loop
        ' variable be typed TextSprite to reach Color. Hidden buttons keep whatever color they
        ' last had.
        For Each sprite As TextSprite In AllSprites.Values
            If sprite.Visible Then
                If sprite.IntersectsWith(e.Position) Then
                    sprite.Color = Color.Red
                Else
                    sprite.Color = Color.White
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Only the four action buttons are toggled; Build and Propaganda keep their visibility. Call
    ''' again whenever the player's capabilities change, or the menu will show stale options.
    ''' </summary>
    Public Sub ShowMenuForPlayer(ByRef player As Player) Implements IMenu.ShowMenuForPlayer
        If player.CanDeployWeapon() Then
            AllSprites(DeployWeaponButtonKey).Visible = True
        Else
            AllSprites(DeployWeaponButtonKey).Visible = False
        End If

        If player.CanDeployDefense() Then
            AllSprites(DeployDefenseButtonKey).Visible = True
        Else
            AllSprites(DeployDefenseButtonKey).Visible = False
        End If

        If player.CanBomb() Then
            AllSprites(BombButtonKey).Visible = True
        Else
            AllSprites(BombButtonKey).Visible = False
        End If

        If player.CanLaunchMissile() Then
            AllSprites(LaunchMissileButtonKey).Visible = True
        Else
            AllSprites(LaunchMissileButtonKey).Visible = False
        End If
    End Sub

    ''' <summary>
    ''' The font is disposed after the sprites that were rendered with it.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        For Each s As Sprite In AllSprites.Values
            s.Dispose()
        Next
        NormalFont.Dispose()
    End Sub
End Class
