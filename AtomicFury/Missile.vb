Imports System.Drawing
Imports System.Timers
Imports SdlDotNet.Graphics.Sprites

''' <summary>
''' Flies straight from the launch pad to the target city, one step every 10 ms, with the rocket
''' sound. On arrival a deployed anti-missile of the target player destroys it; otherwise it may be
''' a dud; otherwise the city loses the damage the missile carries and it explodes there.
''' </summary>
Public Class Missile
    Implements ITemporaryDrawableEntity

    ''' <summary>
    ''' The percent passed to CheckIfChanceOccurs for a missile that does not go off.
    ''' </summary>
    Private Const DudChance As Integer = 10

    ''' <summary>
    ''' Shares the launch pad's missile image, so Dispose drops it before disposing the sprite.
    ''' </summary>
    Private MissileSprite As New Sprite(CommandCenterSprites.MissileDeployed.Surface)

    ''' <summary>
    ''' Restarted after each step rather than repeating, so two steps never run at once on the
    ''' thread pool and the arrival is handled only once.
    ''' </summary>
    Private WithEvents FlightTimer As New Timer(10) With {.AutoReset = False}
    Private Flight As StraightLineMovement

    Private TargetPlayer As Player
    Private TargetCity As City
    Private AmountOfDamageToDo As Integer

    Public Event NoLongerInUse(ByRef drawable As ITemporaryDrawableEntity) Implements ITemporaryDrawableEntity.NoLongerInUse
    Public Event Explosion(ByVal position As Point)
    Public Event MissileWasADud(ByRef sender As Missile)
    Public Event MissileDestroyedByAntiMissile(ByRef defendingPlayer As Player)

    Public Sub New(ByVal startPosition As Point, ByRef targetPlayer As Player, ByVal targetCity As City, ByVal amountOfDamageToDo As Integer)
        Me.TargetPlayer = targetPlayer
        Me.TargetCity = targetCity
        Me.AmountOfDamageToDo = amountOfDamageToDo
        Me.Flight = New StraightLineMovement(startPosition, targetCity.Position, 5)
        Me.MissileSprite.Position = startPosition
        CommonSounds.Rocket.Play()
        FlightTimer.Start()
    End Sub

    Private Sub FlightTimer_Elapsed(ByVal sender As Object, ByVal e As ElapsedEventArgs) Handles FlightTimer.Elapsed
        Dim arrived As Boolean = Me.Flight.MoveOneStep()
        Me.MissileSprite.Position = Me.Flight.Position
        If arrived Then
            Me.Arrive()
        Else
            FlightTimer.Start()
        End If
    End Sub

    Private Sub Arrive()
        If Me.TargetPlayer.AntiMissileDeployed Then
            RaiseEvent MissileDestroyedByAntiMissile(Me.TargetPlayer)
        ElseIf RandomNumberProvider.CheckIfChanceOccurs(DudChance) Then
            RaiseEvent MissileWasADud(Me)
        Else
            Me.TargetCity.Health -= Me.AmountOfDamageToDo
            RaiseEvent Explosion(Me.TargetCity.Position)
        End If
        RaiseEvent NoLongerInUse(Me)
    End Sub

    Public Sub Draw(ByRef display As SdlDotNet.Graphics.Surface) Implements IDrawableEntity.Draw
        display.Blit(MissileSprite)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        MissileSprite.Surface = Nothing
        MissileSprite.Dispose()
        FlightTimer.Dispose()
    End Sub

End Class
