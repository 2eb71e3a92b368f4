Imports SdlDotNet.Graphics

''' <summary>
''' A panel of the gameplay screen's user interface.
''' </summary>
Public Interface IControl
    Sub Draw(ByRef display As Surface)
End Interface
