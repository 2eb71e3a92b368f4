Imports System.Drawing
Imports System.Timers
Imports SdlDotNet.Graphics
Imports SdlDotNet.Graphics.Sprites

''' <summary>
''' People leaving one city for another: they leave the start city at once and walk, on the
''' migration frames facing their way, to the destination city, whose health grows by their number
''' when they arrive.
''' </summary>
Public Class PopulationMigration
    Implements ITemporaryDrawableEntity

    ''' <summary>
    ''' One step every 15 ms; the walking frame changes every fifth step.
    ''' </summary>
    Private WithEvents WalkTimer As New Timer(15) With {.AutoReset = False}
    Private Walk As StraightLineMovement
    Private StepsTaken As Integer = 0

    Private MigrationSprite As AnimatedSprite
    Private DestinationCity As City
    Private NumberOfPeople As Integer

    Public Event NoLongerInUse(ByRef drawable As ITemporaryDrawableEntity) Implements ITemporaryDrawableEntity.NoLongerInUse

    Public Sub New(ByRef startCity As City, ByVal destinationCity As City, ByVal numberOfPeople As Integer)
        startCity.Health -= numberOfPeople
        Me.DestinationCity = destinationCity
        Me.NumberOfPeople = numberOfPeople
        Me.Walk = New StraightLineMovement(startCity.Position, destinationCity.Position, 3)

        Dim frames As SurfaceCollection = CommonSurfaces.Instance().PopulationMigrationMovingRightSurfaces
        If destinationCity.Position.X < startCity.Position.X Then frames = CommonSurfaces.Instance().PopulationMigrationMovingLeftSurfaces
        Me.MigrationSprite = New AnimatedSprite(frames, startCity.Position)
        Me.MigrationSprite.Animate = False

        WalkTimer.Start()
    End Sub

    Private Sub WalkTimer_Elapsed(ByVal sender As Object, ByVal e As ElapsedEventArgs) Handles WalkTimer.Elapsed
        Dim arrived As Boolean = Me.Walk.MoveOneStep()
        Me.StepsTaken += 1
        Me.MigrationSprite.Position = Me.Walk.Position
        Me.MigrationSprite.Frame = (Me.StepsTaken \ 5) Mod Me.MigrationSprite.Animations("Default").Count
        If arrived Then
            Me.DestinationCity.Health += Me.NumberOfPeople
            RaiseEvent NoLongerInUse(Me)
        Else
            WalkTimer.Start()
        End If
    End Sub

    Public Sub Draw(ByRef display As Surface) Implements IDrawableEntity.Draw
        display.Blit(MigrationSprite)
    End Sub

    ''' <summary>
    ''' The frames belong to the shared CommonSurfaces instance, so they are dropped first.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        MigrationSprite.Surface = Nothing
        MigrationSprite.Dispose()
        WalkTimer.Dispose()
    End Sub

End Class
