' Loads the frames for the nuclear explosion, ordinary explosion and population migration
' animations and keeps them in shared collections. The constructor fills each collection in turn.
' Instance builds the single object on its first call and returns that object afterwards, so
' Game's preload call pays the loading cost before play starts. Frames go in by file number, so
' index 0 holds image 1.
Imports SdlDotNet
Imports SdlDotNet.Graphics

Public Class CommonSurfaces

    Private Shared _instance As CommonSurfaces

    Public ReadOnly NuclearExplosionSurfaces As New SurfaceCollection()
    Public ReadOnly ExplosionSurfaces As New SurfaceCollection()
    Public ReadOnly PopulationMigrationMovingRightSurfaces As New SurfaceCollection()
    Public ReadOnly PopulationMigrationMovingLeftSurfaces As New SurfaceCollection()

#Region "Initialization"

    Protected Sub New()
        Me.InitializeNuclearExplosion()
        Me.InitializeExplosion()
        Me.InitializePopulationMigration()
    End Sub

    Private Sub InitializePopulationMigration()

        Dim numberOfImages As Integer = 4

        For i As Integer = 1 To numberOfImages

            Dim surface As New Surface("Resources\images\game\PopulationMigration_" & i & ".png")
            PopulationMigrationMovingRightSurfaces.Add(surface)
            ' Each left-moving frame is a mirrored copy of the right-moving frame at the same
            ' index, so both lists hold four frames in step.
            PopulationMigrationMovingLeftSurfaces.Add(surface.CreateFlippedHorizontalSurface())

        Next

    End Sub

    Private Sub InitializeExplosion()

        Dim numberOfImages As Integer = 6

        For i As Integer = 1 To numberOfImages
            ExplosionSurfaces.Add(New Surface("Resources\images\game\Explosion_" & i & ".png"))
        Next

    End Sub

    Private Sub InitializeNuclearExplosion()

        Dim numberOfImages As Integer = 27

        For i As Integer = 1 To numberOfImages
            NuclearExplosionSurfaces.Add(New Surface("Resources\images\game\NuclearExplosion_" & i & ".png"))
        Next

    End Sub

#End Region

#Region "Instance"

    Public Shared Function Instance() As CommonSurfaces

        If _instance Is Nothing Then _instance = New CommonSurfaces()

        Return _instance

    End Function

#End Region

End Class
