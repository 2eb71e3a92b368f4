' Builds a vertical list of clickable text labels for choosing a warhead size to launch, plus a
' cancel label. The labels are created once, then ShowMenuForPlayer hides the sizes the player
' cannot fire and writes the remaining stock into each label's text. Mouse motion recolors the
' label under the cursor. A button release over a visible label raises ClickedWarheadButton with
' the matching size, or ClickedCancelButton.
Imports SdlDotNet.Graphics
Imports SdlDotNet.Graphics.Sprites
Imports SdlDotNet.Input
Imports System.Drawing

Public Class LaunchMissileMenu
   Implements IMenu

   Private Position As Point
   Public Event ClickedWarheadButton(ByVal warheadType As MissileAndWarheadTypes)
   Public Event ClickedCancelButton()

   ''' <summary>
   ''' These keys index AllSprites and are compared again in HandleMouseButtonUp, so a label added
   ''' or renamed here must change in both places.
   ''' </summary>
   Dim SmallWarheadButtonKey As String = "small warhead"
   Dim MediumWarheadButtonKey As String = "medium warhead"
   Dim LargeWarheadButtonKey As String = "large warhead"
   Dim ExtraLargeWarheadButtonKey As String = "extra large warhead"
   Dim CancelButtonKey As String = "cancel"

   Private AllSprites As Dictionary(Of String, TextSprite)
   ''' <summary>
   ''' Created for each instance by the field initializer, before the constructor body runs, and
   ''' released in Dispose.
   ''' </summary>
   Private NormalFont As SdlDotNet.Graphics.Font = FontFactory.Plain16pt()

   ''' <summary>
   ''' Position must be set before InitializeSprites derives label positions from it, and the
   ''' sprites must exist before ShowMenuForPlayer looks them up by key.
   ''' </summary>
   Public Sub New(ByVal position As Point, ByVal player As Player)
      Me.Position = position
      InitializeSprites()
      ShowMenuForPlayer(player)
   End Sub

   ''' <summary>
   ''' Labels are stacked 25 pixels apart, going down from Position; with Position at (10, 300), the
   ''' extra large label sits at (10, 375) and cancel at (10, 400).
   ''' </summary>
   Private Sub InitializeSprites()
      AllSprites = New Dictionary(Of String, TextSprite)
      AllSprites.Add(SmallWarheadButtonKey, New TextSprite("Small Warhead", NormalFont, Color.White, True, Position))
      AllSprites.Add(MediumWarheadButtonKey, New TextSprite("Medium Warhead", NormalFont, Color.White, True, New Point(Position.X, Position.Y + 25)))
      AllSprites.Add(LargeWarheadButtonKey, New TextSprite("Large Warhead", NormalFont, Color.White, True, New Point(Position.X, Position.Y + 50)))
      AllSprites.Add(ExtraLargeWarheadButtonKey, New TextSprite("Extra Large Warhead", NormalFont, Color.White, True, New Point(Position.X, Position.Y + 75)))
      AllSprites.Add(CancelButtonKey, New TextSprite("Cancel", NormalFont, Color.White, True, New Point(Position.X, Position.Y + 100)))
   End Sub

   Public Sub Draw(ByRef display As Surface) Implements IMenu.Draw
      For Each sprite As Sprite In AllSprites.Values
         display.Blit(sprite)
      Next
   End Sub

   Public Sub HandleMouseButtonUp(ByVal sender As Object, ByVal e As SdlDotNet.Input.MouseButtonEventArgs) Implements IMenu.HandleMouseButtonUp
      For Each kvp As KeyValuePair(Of String, TextSprite) In AllSprites
         ' Hidden labels are skipped, so a size the player cannot fire raises no event even when
         ' its area is clicked. The loop does not stop at the first hit, so every visible label
         ' under the cursor raises its event.
         If kvp.Value.Visible And kvp.Value.IntersectsWith(e.Position) Then
            If kvp.Key = SmallWarheadButtonKey Then
               RaiseEvent ClickedWarheadButton(MissileAndWarheadTypes.Small)
            ElseIf kvp.Key = MediumWarheadButtonKey Then
               RaiseEvent ClickedWarheadButton(MissileAndWarheadTypes.Medium)
            ElseIf kvp.Key = LargeWarheadButtonKey Then
               RaiseEvent ClickedWarheadButton(MissileAndWarheadTypes.Large)
            ElseIf kvp.Key = ExtraLargeWarheadButtonKey Then
               RaiseEvent ClickedWarheadButton(MissileAndWarheadTypes.ExtraLarge)
            ElseIf kvp.Key = CancelButtonKey Then
               RaiseEvent ClickedCancelButton()
            End If
         End If
      Next
   End Sub

   Public Sub HandleMouseMotion(ByVal sender As Object, ByVal e As SdlDotNet.Input.MouseMotionEventArgs) Implements IMenu.HandleMouseMotion
      ' The label under the cursor turns red and every other visible one turns white; hidden
      ' labels keep whatever color they had.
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
   ''' Each warhead label shows the player's stock in parentheses, so 3 small warheads reads "Small
   ''' Warhead (3)". The cancel label is never touched here and keeps its visibility and text.
   ''' </summary>
   Public Sub ShowMenuForPlayer(ByRef player As Player) Implements IMenu.ShowMenuForPlayer
      If player.CanFireSmallWarhead Then
         AllSprites(SmallWarheadButtonKey).Visible = True
         AllSprites(SmallWarheadButtonKey).Text = "Small Warhead (" & player.Inventory.SmallWarheads & ")"
      Else
         AllSprites(SmallWarheadButtonKey).Visible = False
      End If

      If player.CanFireMediumWarhead Then
         AllSprites(MediumWarheadButtonKey).Visible = True
         AllSprites(MediumWarheadButtonKey).Text = "Medium Warhead (" & player.Inventory.MediumWarheads & ")"
      Else
         AllSprites(MediumWarheadButtonKey).Visible = False
      End If

      If player.CanFireLargeWarhead Then
         AllSprites(LargeWarheadButtonKey).Visible = True
         AllSprites(LargeWarheadButtonKey).Text = "Large Warhead (" & player.Inventory.LargeWarheads & ")"
      Else
         AllSprites(LargeWarheadButtonKey).Visible = False
      End If

      If player.CanFireExtraLargeWarhead Then
         AllSprites(ExtraLargeWarheadButtonKey).Visible = True
         AllSprites(ExtraLargeWarheadButtonKey).Text = "Extra Large Warhead (" & player.Inventory.ExtraLargeWarheads & ")"
      Else
         AllSprites(ExtraLargeWarheadButtonKey).Visible = False
      End If
   End Sub

   ''' <summary>
   ''' Disposes every label sprite, then the font created for this instance.
   ''' </summary>
   Public Sub Dispose() Implements IMenu.Dispose
      For Each sprite As Sprite In AllSprites.Values
         sprite.Dispose()
      Next

      NormalFont.Dispose()
   End Sub
End Class
