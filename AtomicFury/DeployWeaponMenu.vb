' Shows a vertical pop-up menu of text buttons for choosing what a player deploys: four missile
' sizes, a bomber, or cancel. The constructor lays out six text sprites 25 pixels apart from the
' given position, then hides or relabels each weapon entry from the player's inventory counts.
' Mouse motion turns visible entries red under the cursor and white elsewhere, and a mouse-button
' release raises the event for the visible entry under the cursor. Draw blits the sprites, and
' Dispose releases the sprites and the font.
Imports System.Drawing
Imports SdlDotNet.Core
Imports SdlDotNet.Graphics
Imports SdlDotNet.Graphics.Sprites
Imports SdlDotNet.Windows
Imports SdlDotNet.Input

Public Class DeployWeaponMenu
    Implements IMenu

    ''' <summary>
    ''' Top-left of the first entry; each later entry is placed a further 25 pixels down.
    ''' </summary>
    Private MenuPosition As Point

    'keys for the Dictionary below and reaction mapping
    Private SmallMissileButtonKey As String = "small missile"
    Private MediumMissileButtonKey As String = "medium missile"
    Private LargeMissileButtonKey As String = "large missile"
    Private ExtraLargeMissileButtonKey As String = "extra large missile"
    Private BomberButtonKey As String = "bomber"
    Private CancelButtonKey As String = "cancel"

    ''' <summary>
    ''' Filled once by InitializeSprites; ShowMenuForPlayer looks entries up by key, so it needs
    ''' this filled first.
    ''' </summary>
    Private AllSprites As Dictionary(Of String, TextSprite)

    ''' <summary>
    ''' Shared by every entry and disposed together with the sprites in Dispose.
    ''' </summary>
    Private NormalFont As SdlDotNet.Graphics.Font = FontFactory.Plain16pt()

    Public Event ClickedMissileButton(ByVal missileType As MissileAndWarheadTypes)
    Public Event ClickedBomberButton()
    Public Event ClickedCancelButton()

    ''' <summary>
    ''' The order matters: ShowMenuForPlayer indexes AllSprites, which InitializeSprites must build
    ''' first.
    ''' </summary>
    Public Sub New(ByVal position As Point, ByVal player As Player)
        Me.MenuPosition = position
        InitializeSprites()
        ShowMenuForPlayer(player)
    End Sub

    Private Sub InitializeSprites()
        AllSprites = New Dictionary(Of String, TextSprite)
        AllSprites.Add(SmallMissileButtonKey, New TextSprite("Small Missile", NormalFont, Color.White, True, Me.MenuPosition))
        ' Example: a position of (100, 200) puts Medium at (100, 225), Bomber at (100, 300) and
        ' Cancel at (100, 325).
        AllSprites.Add(MediumMissileButtonKey, New TextSprite("Medium Missile", NormalFont, Color.White, True, New Point(Me.MenuPosition.X, Me.MenuPosition.Y + 25)))
        AllSprites.Add(LargeMissileButtonKey, New TextSprite("Large Missile", NormalFont, Color.White, True, New Point(Me.MenuPosition.X, Me.MenuPosition.Y + 50)))
        AllSprites.Add(ExtraLargeMissileButtonKey, New TextSprite("Extra Large Missile", NormalFont, Color.White, True, New Point(Me.MenuPosition.X, Me.MenuPosition.Y + 75)))
        AllSprites.Add(BomberButtonKey, New TextSprite("Bomber", NormalFont, Color.White, True, New Point(Me.MenuPosition.X, Me.MenuPosition.Y + 100)))
        AllSprites.Add(CancelButtonKey, New TextSprite("Cancel", NormalFont, Color.White, True, New Point(Me.MenuPosition.X, Me.MenuPosition.Y + 125)))
    End Sub

    Public Sub Draw(ByRef display As Surface) Implements IMenu.Draw
        For Each sprite As Sprite In Me.AllSprites.Values

            display.Blit(sprite)

        Next
    End Sub

    Public Sub HandleMouseButtonUp(ByVal sender As Object, ByVal e As SdlDotNet.Input.MouseButtonEventArgs) Implements IMenu.HandleMouseButtonUp
        For Each kvp As KeyValuePair(Of String, TextSprite) In Me.AllSprites

            ' Hidden entries never fire, so a weapon with zero stock cannot be picked. Each
            ' visible entry that contains the release point raises its own event.
            If kvp.Value.Visible And kvp.Value.IntersectsWith(e.Position) Then

                ' The key picks the event; the missile entries pass their size through a single
                ' shared event, while Bomber and Cancel have their own.
                If kvp.Key = SmallMissileButtonKey Then
                    RaiseEvent ClickedMissileButton(MissileAndWarheadTypes.Small)
                ElseIf kvp.Key = MediumMissileButtonKey Then
                    RaiseEvent ClickedMissileButton(MissileAndWarheadTypes.Medium)
                ElseIf kvp.Key = LargeMissileButtonKey Then
                    RaiseEvent ClickedMissileButton(MissileAndWarheadTypes.Large)
                ElseIf kvp.Key = ExtraLargeMissileButtonKey Then
                    RaiseEvent ClickedMissileButton(MissileAndWarheadTypes.ExtraLarge)
                ElseIf kvp.Key = BomberButtonKey Then
                    RaiseEvent ClickedBomberButton()
                ElseIf kvp.Key = CancelButtonKey Then
                    RaiseEvent ClickedCancelButton()
                End If
            End If
        Next
    End Sub

    Public Sub HandleMouseMotion(ByVal sender As Object, ByVal e As SdlDotNet.Input.MouseMotionEventArgs) Implements IMenu.HandleMouseMotion

        For Each sprite As TextSprite In Me.AllSprites.Values

            ' Hidden sprites are skipped, so they keep whatever colour they had when they were
            ' hidden.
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
    ''' Cancel is never touched here, so it stays visible. A label carries its count, so three small
    ''' missiles show "Small Missile (3)". The text is only rewritten when the count is above zero,
    ''' so a hidden entry keeps its old label until it is shown again. This can be called again to
    ''' refresh the menu after the inventory changes.
    ''' </summary>
    Public Sub ShowMenuForPlayer(ByRef player As Player) Implements IMenu.ShowMenuForPlayer

        If player.Inventory.SmallMissiles > 0 Then
            Me.AllSprites(Me.SmallMissileButtonKey).Visible = True
            Me.AllSprites(Me.SmallMissileButtonKey).Text = "Small Missile (" & player.Inventory.SmallMissiles & ")"
        Else
            Me.AllSprites(Me.SmallMissileButtonKey).Visible = False
        End If

        If player.Inventory.MediumMissiles > 0 Then
            Me.AllSprites(Me.MediumMissileButtonKey).Visible = True
            Me.AllSprites(Me.MediumMissileButtonKey).Text = "Medium Missile (" & player.Inventory.MediumMissiles & ")"
        Else
            Me.AllSprites(Me.MediumMissileButtonKey).Visible = False
        End If

        If player.Inventory.LargeMissiles > 0 Then
            Me.AllSprites(Me.LargeMissileButtonKey).Visible = True
            Me.AllSprites(Me.LargeMissileButtonKey).Text = "Large Missile (" & player.Inventory.LargeMissiles & ")"
        Else
            Me.AllSprites(Me.LargeMissileButtonKey).Visible = False
        End If

        If player.Inventory.ExtraLargeMissiles > 0 Then
            Me.AllSprites(Me.ExtraLargeMissileButtonKey).Visible = True
            Me.AllSprites(Me.ExtraLargeMissileButtonKey).Text = "Extra Large Missile (" & player.Inventory.ExtraLargeMissiles & ")"
        Else
            Me.AllSprites(Me.ExtraLargeMissileButtonKey).Visible = False
        End If

        If player.Inventory.Bombers > 0 Then
            Me.AllSprites(Me.BomberButtonKey).Visible = True
            ' While a bomber is deployed, the entry stays visible and clickable; only the label
            ' gains the suffix.
            If player.BomberDeployed Then
                Me.AllSprites(Me.BomberButtonKey).Text = "Bomber (" & player.Inventory.Bombers & ") - Deployed"
            Else
                Me.AllSprites(Me.BomberButtonKey).Text = "Bomber (" & player.Inventory.Bombers & ")"
            End If
        Else
            Me.AllSprites(Me.BomberButtonKey).Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Both the sprites and the font are released, so Draw and the mouse handlers must not be
    ''' called afterwards.
    ''' </summary>
    Public Sub Dispose() Implements IMenu.Dispose
        For Each text As Sprite In AllSprites.Values
            text.Dispose()
        Next

        NormalFont.Dispose()
    End Sub

End Class
