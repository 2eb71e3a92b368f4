' Stand-in for SDL.NET's SdlDotNet.Graphics.Sprites, written for Atomic Fury: a sprite is a surface
' at a position; an animated sprite shows one frame of its surfaces; a text sprite renders its text
' through SDL_ttf again whenever its text, font or colour changes.
Imports System.Drawing
Imports Tao.Sdl

Namespace SdlDotNet.Graphics.Sprites

    Public Class Sprite
        Implements IDisposable

        Public Surface As Surface
        Public Position As Point
        Public Visible As Boolean = True

        Public Sub New(ByVal surface As Surface)
            Me.New(surface, New Point(0, 0))
        End Sub

        Public Sub New(ByVal surface As Surface, ByVal position As Point)
            Me.Surface = surface
            Me.Position = position
        End Sub

        Public ReadOnly Property Width() As Integer
            Get
                Return If(Me.Surface Is Nothing, 0, Me.Surface.Width)
            End Get
        End Property

        Public ReadOnly Property Height() As Integer
            Get
                Return If(Me.Surface Is Nothing, 0, Me.Surface.Height)
            End Get
        End Property

        Public Function IntersectsWith(ByVal point As Point) As Boolean
            Return New Rectangle(Me.Position.X, Me.Position.Y, Me.Width, Me.Height).Contains(point)
        End Function

        ''' <summary>
        ''' Frees the surface the sprite shows; set Surface to Nothing first to keep a shared one.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            If Me.Surface IsNot Nothing Then Me.Surface.Dispose()
        End Sub

    End Class

    ''' <summary>
    ''' The frames of an animated sprite under the name "Default".
    ''' </summary>
    Public Class AnimationCollection
        Inherits Dictionary(Of String, SurfaceCollection)

        ''' <summary>
        ''' Kept only: the game steps every animation's frames itself.
        ''' </summary>
        Public [Loop] As Boolean = True
    End Class

    Public Class AnimatedSprite
        Inherits Sprite

        Public ReadOnly Animations As New AnimationCollection
        ''' <summary>
        ''' Kept only: the game turns animation off and sets Frame itself.
        ''' </summary>
        Public Animate As Boolean = True
        Private _frame As Integer

        Public Sub New(ByVal surfaces As SurfaceCollection, ByVal position As Point)
            MyBase.New(surfaces(0), position)
            Me.Animations.Add("Default", surfaces)
        End Sub

        Public Property Frame() As Integer
            Get
                Return _frame
            End Get
            Set(ByVal value As Integer)
                _frame = value
                Me.Surface = Me.Animations("Default")(value)
            End Set
        End Property

    End Class

    Public Class TextSprite
        Inherits Sprite

        Private _text As String
        Private _font As Font
        Private _color As Color
        Private ReadOnly AntiAlias As Boolean

        Public Sub New(ByVal text As String, ByVal font As Font, ByVal color As Color, ByVal antiAlias As Boolean, ByVal position As Point)
            MyBase.New(Nothing, position)
            _text = text
            _font = font
            _color = color
            Me.AntiAlias = antiAlias
            Render()
        End Sub

        Public Property Text() As String
            Get
                Return _text
            End Get
            Set(ByVal value As String)
                _text = value
                Render()
            End Set
        End Property

        Public WriteOnly Property Font() As Font
            Set(ByVal value As Font)
                _font = value
                Render()
            End Set
        End Property

        Public WriteOnly Property Color() As Color
            Set(ByVal value As Color)
                _color = value
                Render()
            End Set
        End Property

        ''' <summary>
        ''' An empty text, or a font already disposed, leaves the sprite without a surface, so it
        ''' draws nothing and is hit nowhere.
        ''' </summary>
        Private Sub Render()
            SyncLock Native.Gate
                If Me.Surface IsNot Nothing Then Me.Surface.Dispose()
                Me.Surface = Nothing
                If String.IsNullOrEmpty(_text) OrElse _font Is Nothing OrElse _font.Handle = IntPtr.Zero Then Return
                Dim foreground As New Sdl.SDL_Color(_color.R, _color.G, _color.B)
                Dim handle As IntPtr
                If Me.AntiAlias Then
                    handle = SdlTtf.TTF_RenderUTF8_Blended(_font.Handle, _text, foreground)
                Else
                    handle = SdlTtf.TTF_RenderUTF8_Solid(_font.Handle, _text, foreground)
                End If
                If handle = IntPtr.Zero Then Throw New SdlException(SdlTtf.TTF_GetError())
                Me.Surface = New Surface(handle, True)
            End SyncLock
        End Sub

    End Class

End Namespace
