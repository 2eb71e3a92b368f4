' Stand-in for SDL.NET's SdlDotNet.Input, written for Atomic Fury: the mouse through Debian's
' Tao.Sdl, and the arguments of the keyboard and mouse events that SdlDotNet.Core raises.
Imports System.Drawing
Imports Tao.Sdl

Namespace SdlDotNet.Input

    ''' <summary>
    ''' SDL's key symbols; other keys arrive as their plain number.
    ''' </summary>
    Public Enum Key
        ''' <summary>
        ''' Only Escape is named here, unlike SDL.NET's Key, which names every key SDL knows.
        ''' </summary>
        Escape = Sdl.SDLK_ESCAPE
    End Enum

    Public Class KeyboardEventArgs
        Inherits EventArgs

        Public ReadOnly Key As Key

        Public Sub New(ByVal key As Key)
            Me.Key = key
        End Sub
    End Class

    Public Class MouseEventArgs
        Inherits EventArgs

        Public ReadOnly Position As Point

        Public Sub New(ByVal position As Point)
            Me.Position = position
        End Sub

        Public ReadOnly Property X() As Integer
            Get
                Return Me.Position.X
            End Get
        End Property

        Public ReadOnly Property Y() As Integer
            Get
                Return Me.Position.Y
            End Get
        End Property
    End Class

    Public Class MouseButtonEventArgs
        Inherits MouseEventArgs

        ''' <summary>
        ''' Holds only the position, unlike SDL.NET, whose mouse button arguments also tell which
        ''' button it was.
        ''' </summary>
        Public Sub New(ByVal position As Point)
            MyBase.New(position)
        End Sub
    End Class

    Public Class MouseMotionEventArgs
        Inherits MouseEventArgs

        Public Sub New(ByVal position As Point)
            MyBase.New(position)
        End Sub
    End Class

    Public NotInheritable Class Mouse

        Private Sub New()
        End Sub

        Public Shared WriteOnly Property ShowCursor() As Boolean
            Set(ByVal value As Boolean)
                Sdl.SDL_ShowCursor(If(value, Sdl.SDL_ENABLE, Sdl.SDL_DISABLE))
            End Set
        End Property

        Public Shared ReadOnly Property MousePosition() As Point
            Get
                Dim x, y As Integer
                Sdl.SDL_GetMouseState(x, y)
                Return New Point(x, y)
            End Get
        End Property

    End Class

End Namespace
