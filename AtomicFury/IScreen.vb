Imports SdlDotNet.Graphics
Imports SdlDotNet.Input

''' <summary>
''' A whole screen of the game: the main loop draws it and hands it the player's input.
''' </summary>
Public Interface IScreen
    Inherits IDisposable

    Sub Draw(ByRef display As Surface)
    Sub HandleKeyboardUp(ByVal sender As Object, ByVal e As KeyboardEventArgs)
    Sub HandleMouseButtonUp(ByVal sender As Object, ByVal e As MouseButtonEventArgs)
    Sub HandleMouseMotion(ByVal sender As Object, ByVal e As MouseMotionEventArgs)
End Interface
