' Flies a bomber sprite one pixel per timer tick toward a list of waypoints, circling a square
' around its command center until it is sent to bomb a city. Each tick runs on a timer thread. It
' checks whether the bomber has reached the current waypoint, then either bombs or advances to the
' next waypoint. It then steps one pixel toward the waypoint and swaps the sprite surface to match
' the direction. BombTarget replaces the waypoints with the city's position. On arrival,
' PerformBombing either reports the bomber destroyed by anti-aircraft, or damages the city,
' reports a nuclear explosion and returns to circling. Draw, BombTarget and the tick share the
' position and waypoint state under a lock on the instance.
Imports System.Drawing
Imports System.Timers
Imports SdlDotNet.Graphics
Imports SdlDotNet.Graphics.Sprites

Public Class Bomber
    Implements ITemporaryDrawableEntity

    Private CommandCenterLocation As Point

    ''' <summary>
    ''' The image is loaded once per bomber and rotated into the other three headings, so changing
    ''' direction only reassigns a surface.
    ''' </summary>
    Private ReadOnly BomberFlyingUp As Surface = New Surface("resources\images\game\Bomber.png")
    Private ReadOnly BomberFlyingLeft As Surface = BomberFlyingUp.CreateRotatedSurface(90)
    Private ReadOnly BomberFlyingRight As Surface = BomberFlyingUp.CreateRotatedSurface(-90)
    Private ReadOnly BomberFlyingDown As Surface = BomberFlyingUp.CreateRotatedSurface(180)
    Private _currentOrientation As Orientation = Orientation.Left
    Private Property CurrentOrientation() As Orientation
        Get
            Return _currentOrientation
        End Get
        Set(ByVal value As Orientation)
            ' The surface is reassigned only when the heading actually changes, so consecutive
            ' ticks in the same direction leave the sprite alone.
            If value <> _currentOrientation Then
                _currentOrientation = value
                If value = Orientation.Down Then
                    BomberSprite.Surface = BomberFlyingDown
                ElseIf value = Orientation.Left Then
                    BomberSprite.Surface = BomberFlyingLeft
                ElseIf value = Orientation.Right Then
                    BomberSprite.Surface = BomberFlyingRight
                ElseIf value = Orientation.Up Then
                    BomberSprite.Surface = BomberFlyingUp
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Starts with the left-facing surface to match the initial value of _currentOrientation.
    ''' </summary>
    Private BomberSprite As Sprite = New Sprite(BomberFlyingLeft)

    ''' <summary>
    ''' A 1 ms interval. System.Timers raises Elapsed on a thread-pool thread, not on the thread
    ''' that calls Draw, so each tick, Draw and BombTarget lock the bomber.
    ''' </summary>
    Private WithEvents timer As New Timer(1)
    ''' <summary>
    ''' Waypoints in screen pixels: four square corners while circling, or the single target city
    ''' position while bombing.
    ''' </summary>
    Private DestinationList As New List(Of Point)
    Private CurrentDestinationIndex As Integer = 0
    Private CurrentPosition As Point
    ''' <summary>
    ''' Bombing makes the tick call PerformBombing on arrival; any other status makes it advance to
    ''' the next waypoint.
    ''' </summary>
    Private CurrentStatus As BomberStatus = BomberStatus.AwaitingOrders

    Private CurrentTargetPlayer As Player
    Private CurrentTargetCity As City
    Private CurrentAmountOfDamageToDo As Integer

    Public Event NoLongerInUse(ByRef drawable As ITemporaryDrawableEntity) Implements ITemporaryDrawableEntity.NoLongerInUse
    Public Event NuclearExplosion(ByVal position As Point)
    Public Event Explosion(ByVal position As Point)
    Public Event BomberDestroyedByAntiAircraft(ByRef defendingPlayer As Player, ByRef bomberOwner As Player)

    Private Owner As Player

    Public Sub New(ByVal commandCenterLocation As Point, ByRef owner As Player)
        Me.Owner = owner
        Me.CommandCenterLocation = commandCenterLocation
        Me.CurrentPosition = commandCenterLocation
        CircleBase()
        timer.Start()
    End Sub

    Public Sub CircleBase()
        Me.CurrentStatus = BomberStatus.AwaitingOrders
        Me.DestinationList.Clear()
        Me.CurrentDestinationIndex = 0
        ' Corners lie 50 pixels out on each axis. For example, a center of (200,100) gives
        ' (150,50), (250,50), (250,150) and (150,150), visited in that order.
        Me.DestinationList.Add(New Point(CommandCenterLocation.X - 50, CommandCenterLocation.Y - 50))
        Me.DestinationList.Add(New Point(CommandCenterLocation.X + 50, CommandCenterLocation.Y - 50))
        Me.DestinationList.Add(New Point(CommandCenterLocation.X + 50, CommandCenterLocation.Y + 50))
        Me.DestinationList.Add(New Point(CommandCenterLocation.X - 50, CommandCenterLocation.Y + 50))
    End Sub

    ''' <summary>
    ''' Damage is only stored here and is applied when the bomber arrives over the city.
    ''' </summary>
    Public Sub BombTarget(ByVal targetPlayer As Player, ByVal targetCity As City, ByVal amountOfDamageToDo As Integer)
        SyncLock Me
            Me.CurrentTargetCity = targetCity
            Me.CurrentTargetPlayer = targetPlayer
            Me.CurrentAmountOfDamageToDo = amountOfDamageToDo
            Me.DestinationList.Clear()
            Me.CurrentDestinationIndex = 0
            Me.DestinationList.Add(targetCity.Position)
            Me.CurrentStatus = BomberStatus.Bombing
        End SyncLock
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        BomberSprite.Dispose()
        timer.Dispose()
    End Sub

    Public Sub Draw(ByRef display As SdlDotNet.Graphics.Surface) Implements IDrawableEntity.Draw
        SyncLock Me
            display.Blit(BomberSprite, CurrentPosition)
        End SyncLock
    End Sub

    ''' <summary>
    ''' Runs inside the tick's lock. The status is reset first, so later arrivals at this position
    ''' are treated as waypoint changes rather than repeat bombings.
    ''' </summary>
    Private Sub PerformBombing()
        Me.CurrentStatus = BomberStatus.AwaitingOrders
        If Me.CurrentTargetPlayer.AntiAircraftDeployed Then
            RaiseEvent Explosion(Me.CurrentPosition)
            RaiseEvent BomberDestroyedByAntiAircraft(Me.CurrentTargetPlayer, Me.Owner)
        Else
            Me.CurrentTargetCity.Health -= Me.CurrentAmountOfDamageToDo

            RaiseEvent NuclearExplosion(Me.CurrentTargetCity.Position)

            CircleBase()
        End If
    End Sub

    ''' <summary>
    ''' A bomber launched from center (200,100) first heads for (150,50): it moves 50 ticks left,
    ''' then 50 ticks up.
    ''' </summary>
    Private Sub timer_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles timer.Elapsed
        SyncLock Me
            If Me.HasReachedDestination() Then
                If Me.CurrentStatus = BomberStatus.Bombing Then
                    PerformBombing()
                Else
                    Me.MoveToNextDestination()
                End If
            End If

            ' Point is a structure, so newPoint is an independent copy that is edited and then
            ' written back.
            Dim newPoint As New Point(Me.CurrentPosition.X, Me.CurrentPosition.Y)

            ' X is closed before Y is touched, so every leg is L-shaped: horizontal first, then
            ' vertical.
            If (Me.CurrentPosition.X > Me.DestinationList.Item(Me.CurrentDestinationIndex).X) Then
                CurrentOrientation = Orientation.Left
                newPoint.X -= 1
            ElseIf (Me.CurrentPosition.X < Me.DestinationList.Item(Me.CurrentDestinationIndex).X) Then
                CurrentOrientation = Orientation.Right
                newPoint.X += 1
            ElseIf (Me.CurrentPosition.Y > Me.DestinationList.Item(Me.CurrentDestinationIndex).Y) Then
                CurrentOrientation = Orientation.Up
                newPoint.Y -= 1
            ElseIf (Me.CurrentPosition.Y < Me.DestinationList.Item(Me.CurrentDestinationIndex).Y) Then
                CurrentOrientation = Orientation.Down
                newPoint.Y += 1
            End If

            Me.CurrentPosition = newPoint
        End SyncLock
    End Sub

    ''' <summary>
    ''' An exception from the lookup, such as an index past the end of an empty list, counts as
    ''' arrival.
    ''' </summary>
    Private Function HasReachedDestination() As Boolean
        Try
            If Me.CurrentPosition = Me.DestinationList.Item(Me.CurrentDestinationIndex) Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Return True
        End Try
    End Function

    ''' <summary>
    ''' Wraps past the last waypoint back to 0. With four corners the index goes 3 to 4 to 0; with a
    ''' single city target it stays 0.
    ''' </summary>
    Private Sub MoveToNextDestination()
        Me.CurrentDestinationIndex += 1
        If Not DestinationList.Count > CurrentDestinationIndex Then
            Me.CurrentDestinationIndex = 0
        End If
    End Sub

End Class
