Imports SdlDotNet.Graphics

''' <summary>
''' Anything that draws itself onto the display.
''' </summary>
Public Interface IDrawableEntity
    Sub Draw(ByRef display As Surface)
End Interface
