Imports SdlDotNet.Input

''' <summary>
''' One of the gameplay menus that GameplayMenuContainer switches between.
''' </summary>
Public Interface IMenu
    Inherits IDrawableEntity, IDisposable

    Sub HandleMouseButtonUp(ByVal sender As Object, ByVal e As MouseButtonEventArgs)
    Sub HandleMouseMotion(ByVal sender As Object, ByVal e As MouseMotionEventArgs)
    Sub ShowMenuForPlayer(ByRef player As Player)
End Interface
