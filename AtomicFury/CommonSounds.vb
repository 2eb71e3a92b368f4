' Loads three shared sound effects once, from paths relative to the working directory.
Imports SdlDotNet.Audio

Public Class CommonSounds

    Public Shared [Click] As New Sound("resources\sounds\click.wav")
    Public Shared Explosion As New Sound("resources\sounds\explosion.wav")
    Public Shared Rocket As New Sound("resources\sounds\rocket.wav")

End Class
