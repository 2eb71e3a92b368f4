' Loads the seven city images once as shared sprites, from paths relative to the working
' directory. City.Draw picks from them by health band, Metropolis highest and Crater at zero, and
' City.IntersectsWithPoint uses LargeCity's size.
Imports SdlDotNet.Graphics
Imports SdlDotNet.Graphics.Sprites

Public Class CitySprites

    Public Shared Metropolis As New Sprite(New Surface("resources\images\game\City_1.png"))
    Public Shared LargeCity As New Sprite(New Surface("resources\images\game\City_2.png"))
    Public Shared SmallCity As New Sprite(New Surface("resources\images\game\City_3.png"))
    Public Shared Town As New Sprite(New Surface("resources\images\game\City_4.png"))
    Public Shared Village As New Sprite(New Surface("resources\images\game\City_5.png"))
    Public Shared Hut As New Sprite(New Surface("resources\images\game\City_6.png"))
    Public Shared Crater As New Sprite(New Surface("resources\images\game\City_7.png"))

End Class
