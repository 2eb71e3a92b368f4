Imports SdlDotNet.Core
Imports SdlDotNet.Graphics
Imports SdlDotNet.Graphics.Sprites
Imports SdlDotNet.Input
Imports System.Drawing

Public Class BombMenu : Implements IMenu
#Region "Members"
    ''' <summary>
    ''' Top-left of the first button. Each later button sits 25 pixels lower, so with Position (100,
    ''' 200) the Cancel button lands at (100, 275).
    ''' </summary>
    Private Position As Point
    ''' <summary>
    ''' These keys are used both to store the buttons in InitializeSprites and to tell them apart in
    ''' HandleMouseButtonUp and ShowMenuForPlayer, so every lookup must use the same field.
    ''' </summary>
    Private SmallWarheadButtonKey As String = "small warhead"
    Private MediumWarheadButtonKey As String = "medium warhead"
    Private LargeWarheadButtonKey As String = "large warhead"
    Private CancelButtonKey As String = "cancel"
    ''' <summary>
    ''' InitializeSprites fills this and ShowMenuForPlayer indexes it by key, so it must exist
    ''' before any other method runs.
    ''' </summary>
    Private AllSprites As Dictionary(Of String, TextSprite)
    Private NormalFont As SdlDotNet.Graphics.Font
#End Region 'Members

#Region "Events"
    ''' <summary>
    ''' Carries the size that was picked. It is raised for each visible warhead button that contains
    ''' the release point.
    ''' </summary>
    Event ClickedWarheadButton(ByVal warheadType As MissileAndWarheadTypes)
    Event ClickedCancelButton()
#End Region 'Events

#Region "Constructor"
    ''' <summary>
    ''' The order matters. The font must be set before InitializeSprites builds the sprites with it,
    ''' and the dictionary must be filled before ShowMenuForPlayer looks the buttons up.
    ''' </summary>
    Public Sub New(ByVal position As Point, ByVal player As Player)
        NormalFont = FontFactory.Plain16pt
        Me.Position = position
        Me.InitializeSprites()
        Me.ShowMenuForPlayer(player)
    End Sub
#End Region

#Region "Methods"

    ''' <summary>
    ''' Every button starts white and visible. ShowMenuForPlayer then hides the warhead buttons the
    ''' player has none of.
    ''' </summary>
    Private Sub InitializeSprites()
        AllSprites = New Dictionary(Of String, TextSprite)

        AllSprites.Add(SmallWarheadButtonKey, New TextSprite("Small Warhead", NormalFont, Color.White, True, Position))
        AllSprites.Add(MediumWarheadButtonKey, New TextSprite("Medium Warhead", NormalFont, Color.White, True, New Point(Position.X, Position.Y + 25)))
        AllSprites.Add(LargeWarheadButtonKey, New TextSprite("Large Warhead", NormalFont, Color.White, True, New Point(Position.X, Position.Y + 50)))
        AllSprites.Add(CancelButtonKey, New TextSprite("Cancel", NormalFont, Color.White, True, New Point(Position.X, Position.Y + 75)))
    End Sub

    Public Sub Draw(ByRef display As SdlDotNet.Graphics.Surface) Implements IMenu.Draw
        For Each s As Sprite In AllSprites.Values
            display.Blit(s)
        Next
    End Sub

    Public Sub HandleMouseButtonUp(ByVal sender As Object, ByVal e As SdlDotNet.Input.MouseButtonEventArgs) Implements IMenu.HandleMouseButtonUp
        For Each kvp As KeyValuePair(Of String, TextSprite) In AllSprites
            ' Hidden buttons are skipped, so a size with zero stock cannot be picked even when the
            ' pointer is over its place.
            If kvp.Value.Visible And kvp.Value.IntersectsWith(e.Position) Then
                If kvp.Key = SmallWarheadButtonKey Then
                    RaiseEvent ClickedWarheadButton(MissileAndWarheadTypes.Small)
                ElseIf kvp.Key = MediumWarheadButtonKey Then
                    RaiseEvent ClickedWarheadButton(MissileAndWarheadTypes.Medium)
                ElseIf kvp.Key = LargeWarheadButtonKey Then
                    RaiseEvent ClickedWarheadButton(MissileAndWarheadTypes.Large)
                ElseIf kvp.Key = CancelButtonKey Then
                    RaiseEvent ClickedCancelButton()
                End If
            End If
        Next
    End Sub

    Public Sub HandleMouseMotion(ByVal sender As Object, ByVal e As SdlDotNet.Input.MouseMotionEventArgs) Implements IMenu.HandleMouseMotion
        ' Hover highlight: a visible sprite turns red under the pointer and white elsewhere. A
        ' hidden sprite keeps whatever color it last had.
        For Each s As TextSprite In AllSprites.Values
            If s.Visible Then
                If s.IntersectsWith(e.Position) Then
                    s.Color = Color.Red
                Else
                    s.Color = Color.White
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Each warhead button is shown only when its count is above zero, and its label carries the
    ''' count; for example, 3 small warheads gives "Small Warhead (3)". At zero the button is
    ''' hidden. Cancel is never touched here, so it stays visible. Calling this again after the
    ''' inventory changes refreshes the labels.
    ''' </summary>
    Public Sub ShowMenuForPlayer(ByRef player As Player) Implements IMenu.ShowMenuForPlayer
        If player.Inventory.SmallWarheads > 0 Then
            AllSprites(SmallWarheadButtonKey).Visible = True
            AllSprites(SmallWarheadButtonKey).Text = "Small Warhead (" & player.Inventory.SmallWarheads & ")"
        Else
            AllSprites(SmallWarheadButtonKey).Visible = False
        End If

        If player.Inventory.MediumWarheads > 0 Then
            AllSprites(MediumWarheadButtonKey).Visible = True
            AllSprites(MediumWarheadButtonKey).Text = "Medium Warhead (" & player.Inventory.MediumWarheads & ")"
        Else
            AllSprites(MediumWarheadButtonKey).Visible = False
        End If

        If player.Inventory.LargeWarheads > 0 Then
            AllSprites(LargeWarheadButtonKey).Visible = True
            AllSprites(LargeWarheadButtonKey).Text = "Large Warhead (" & player.Inventory.LargeWarheads & ")"
        Else
            AllSprites(LargeWarheadButtonKey).Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Frees each sprite and then the font they were built with.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        For Each s In AllSprites.Values
            s.Dispose()
        Next
        NormalFont.Dispose()
    End Sub
#End Region

End Class
