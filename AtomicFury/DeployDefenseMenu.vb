Imports SdlDotNet.Core
Imports SdlDotNet.Graphics
Imports SdlDotNet.Graphics.Sprites
Imports SdlDotNet.Input
Imports System.Drawing

Public Class DeployDefenseMenu : Implements IMenu
#Region "Members"
    ''' <summary>
    ''' Top-left of the first button. The next two buttons sit 25 and 50 pixels below it.
    ''' </summary>
    Private Position As Point
    ''' <summary>
    ''' InitializeSprites stores each button under these keys, and HandleMouseButtonUp and
    ''' ShowMenuForPlayer match against them, so all three must use the same field.
    ''' </summary>
    Private AntiAircraftButtonKey As String = "anti aircraft"
    Private AntiMissileButtonKey As String = "anti missile"
    Private CancelButtonKey As String = "cancel"
    Private AllSprites As Dictionary(Of String, TextSprite)
    Private NormalFont As SdlDotNet.Graphics.Font
#End Region 'Members

#Region "Events"
    ''' <summary>
    ''' Each of these is raised from HandleMouseButtonUp when its matching visible button contains
    ''' the release point.
    ''' </summary>
    Event ClickedAntiAircraftButton()
    Event ClickedAntiMissileButton()
    Event ClickedCancelButton()
#End Region 'Events

#Region "Constructor"
    ''' <summary>
    ''' The font is set first, then the sprites, then ShowMenuForPlayer. The sprites are created
    ''' with NormalFont and ShowMenuForPlayer looks them up by key, so changing the order breaks one
    ''' of those steps.
    ''' </summary>
    Public Sub New(ByVal position As Point, ByVal player As Player)
        Me.NormalFont = FontFactory.Plain16pt
        Me.Position = position
        Me.InitializeSprites()
        Me.ShowMenuForPlayer(player)
    End Sub

#End Region

#Region "Methods"

    Private Sub InitializeSprites()
        AllSprites = New Dictionary(Of String, TextSprite)

        AllSprites.Add(Me.AntiAircraftButtonKey, New TextSprite("Anti-Aircraft", NormalFont, Color.White, True, Position))
        AllSprites.Add(Me.AntiMissileButtonKey, New TextSprite("Anti-Missile", NormalFont, Color.White, True, New Point(Position.X, Position.Y + 25)))
        AllSprites.Add(Me.CancelButtonKey, New TextSprite("Cancel", NormalFont, Color.White, True, New Point(Position.X, Position.Y + 50)))
    End Sub

    Public Sub Draw(ByRef display As SdlDotNet.Graphics.Surface) Implements IMenu.Draw
        For Each s As Sprite In AllSprites.Values
            display.Blit(s)
        Next
    End Sub

    Public Sub HandleMouseButtonUp(ByVal sender As Object, ByVal e As SdlDotNet.Input.MouseButtonEventArgs) Implements IMenu.HandleMouseButtonUp
        For Each kvp As KeyValuePair(Of String, TextSprite) In AllSprites
            ' Only visible buttons react, so a defense with no stock cannot be clicked.
            If kvp.Value.Visible And kvp.Value.IntersectsWith(e.Position) Then
                If kvp.Key = Me.AntiAircraftButtonKey Then
                    RaiseEvent ClickedAntiAircraftButton()
                ElseIf kvp.Key = Me.AntiMissileButtonKey Then
                    RaiseEvent ClickedAntiMissileButton()
                ElseIf kvp.Key = Me.CancelButtonKey Then
                    RaiseEvent ClickedCancelButton()
                End If
            End If
        Next
    End Sub

    Public Sub HandleMouseMotion(ByVal sender As Object, ByVal e As SdlDotNet.Input.MouseMotionEventArgs) Implements IMenu.HandleMouseMotion
        ' This follows the same visibility rule as the click test: visible sprites turn red under
        ' the pointer and white elsewhere. Hidden ones keep their last color.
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
    ''' A defense button is shown only when its stock is above zero. Its label carries the count
    ''' and, if that defense is already deployed, a suffix; with 2 anti-missile units deployed it
    ''' reads "Anti-Missile (2) - Deployed". At zero the button is hidden, while Cancel is never
    ''' hidden.
    ''' </summary>
    Public Sub ShowMenuForPlayer(ByRef player As Player) Implements IMenu.ShowMenuForPlayer
        If player.Inventory.AntiAircraft > 0 Then
            AllSprites(Me.AntiAircraftButtonKey).Visible = True
            If player.AntiAircraftDeployed Then
                AllSprites(Me.AntiAircraftButtonKey).Text = "Anti-Aircraft (" & player.Inventory.AntiAircraft & ") - Deployed"
            Else
                AllSprites(Me.AntiAircraftButtonKey).Text = "Anti-Aircraft (" & player.Inventory.AntiAircraft & ")"
            End If
        Else
            AllSprites(Me.AntiAircraftButtonKey).Visible = False
        End If

        If player.Inventory.AntiMissile > 0 Then
            AllSprites(Me.AntiMissileButtonKey).Visible = True
            If player.AntiMissileDeployed Then
                AllSprites(Me.AntiMissileButtonKey).Text = "Anti-Missile (" & player.Inventory.AntiMissile & ") - Deployed"
            Else
                AllSprites(Me.AntiMissileButtonKey).Text = "Anti-Missile (" & player.Inventory.AntiMissile & ")"
            End If
        Else
            AllSprites(Me.AntiMissileButtonKey).Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Releases the sprites and then the font they share.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        For Each s In AllSprites.Values
            s.Dispose()
        Next
        NormalFont.Dispose()
    End Sub
#End Region

End Class
