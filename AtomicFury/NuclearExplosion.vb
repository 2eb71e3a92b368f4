Imports System.Drawing

''' <summary>
''' An explosion shown on the nuclear explosion frames, where a missile or a bomb hits a city.
''' </summary>
Public Class NuclearExplosion
    Inherits Explosion

    Public Sub New(ByVal position As Point)
        MyBase.New(position, CommonSurfaces.Instance().NuclearExplosionSurfaces)
    End Sub

End Class
