' Stand-in for SDL.NET's SdlDotNet.Graphics, written for Atomic Fury: the window, surfaces loaded
' through SDL_image and changed through SDL_gfx, and fonts opened through SDL_ttf, all by way of
' Debian's Tao.Sdl.
Imports System.Drawing
Imports System.Runtime.InteropServices
Imports SdlDotNet.Graphics.Sprites
Imports SdlDotNet.Windows
Imports Tao.Sdl

Namespace SdlDotNet.Graphics

    Public NotInheritable Class Video

        Private Sub New()
        End Sub

        ''' <summary>
        ''' Starts SDL's video first, so that the caption is kept until the window opens.
        ''' </summary>
        Public Shared WriteOnly Property WindowCaption() As String
            Set(ByVal value As String)
                Native.StartSubsystem(Sdl.SDL_INIT_VIDEO)
                Sdl.SDL_WM_SetCaption(value, value)
            End Set
        End Property

        Public Shared Function SetVideoMode(ByVal width As Integer, ByVal height As Integer) As Surface
            Native.StartSubsystem(Sdl.SDL_INIT_VIDEO)
            Dim handle As IntPtr = Sdl.SDL_SetVideoMode(width, height, 32, Sdl.SDL_SWSURFACE)
            If handle = IntPtr.Zero Then Throw New SdlException(Sdl.SDL_GetError())
            Return New Surface(handle, False)
        End Function

    End Class

    Public Class Surface
        Implements IDisposable

        Friend Handle As IntPtr
        ''' <summary>
        ''' The window's own surface belongs to SDL and is never freed here.
        ''' </summary>
        Private ReadOnly OwnsHandle As Boolean

        Public Sub New(ByVal fileName As String)
            Me.New(SdlImage.IMG_Load(WindowsPath.Resolve(fileName)), True)
            If Me.Handle = IntPtr.Zero Then Throw New SdlException(fileName & ": " & Sdl.SDL_GetError())
        End Sub

        Friend Sub New(ByVal handle As IntPtr, ByVal ownsHandle As Boolean)
            Me.Handle = handle
            Me.OwnsHandle = ownsHandle
        End Sub

        ''' <summary>
        ''' Tao.Sdl's SDL_Surface is packed for 32-bit machines, so the fields that follow the
        ''' first pointer are read at SDL's own offsets: format after the 32-bit flags and its
        ''' padding, then the width and the height.
        ''' </summary>
        Private ReadOnly Property Format() As IntPtr
            Get
                Return Marshal.ReadIntPtr(Me.Handle, IntPtr.Size)
            End Get
        End Property

        Public ReadOnly Property Width() As Integer
            Get
                If Me.Handle = IntPtr.Zero Then Return 0
                Return Marshal.ReadInt32(Me.Handle, 2 * IntPtr.Size)
            End Get
        End Property

        Public ReadOnly Property Height() As Integer
            Get
                If Me.Handle = IntPtr.Zero Then Return 0
                Return Marshal.ReadInt32(Me.Handle, 2 * IntPtr.Size + 4)
            End Get
        End Property

        Public Sub Blit(ByVal sprite As Sprite)
            Me.Blit(sprite, sprite.Position)
        End Sub

        ''' <summary>
        ''' Draws the sprite's surface with its top left corner at position; a hidden sprite, or one
        ''' without a surface, draws nothing.
        ''' </summary>
        Public Sub Blit(ByVal sprite As Sprite, ByVal position As Point)
            SyncLock Native.Gate
                Dim source As Surface = sprite.Surface
                If Not sprite.Visible OrElse source Is Nothing OrElse source.Handle = IntPtr.Zero Then Return
                Dim sourceArea As New Sdl.SDL_Rect(0, 0, CShort(source.Width), CShort(source.Height))
                Dim targetArea As New Sdl.SDL_Rect(CShort(position.X), CShort(position.Y), 0, 0)
                Sdl.SDL_BlitSurface(source.Handle, sourceArea, Me.Handle, targetArea)
            End SyncLock
        End Sub

        Public Sub Fill(ByVal color As Color)
            Dim area As New Sdl.SDL_Rect(0, 0, CShort(Me.Width), CShort(Me.Height))
            Sdl.SDL_FillRect(Me.Handle, area, Sdl.SDL_MapRGB(Me.Format, color.R, color.G, color.B))
        End Sub

        Public Sub Update()
            Sdl.SDL_Flip(Me.Handle)
        End Sub

        Public Sub Unlock()
            Sdl.SDL_UnlockSurface(Me.Handle)
        End Sub

        Public Function CreateScaledSurface(ByVal zoomX As Double, ByVal zoomY As Double, ByVal antiAlias As Boolean) As Surface
            Return Derived(SdlGfx.zoomSurface(Me.Handle, zoomX, zoomY, If(antiAlias, SdlGfx.SMOOTHING_ON, SdlGfx.SMOOTHING_OFF)))
        End Function

        Public Function CreateRotatedSurface(ByVal degrees As Integer) As Surface
            Return Derived(SdlGfx.rotozoomSurface(Me.Handle, degrees, 1, SdlGfx.SMOOTHING_ON))
        End Function

        ''' <summary>
        ''' SDL_gfx mirrors a surface when it is zoomed by a negative factor.
        ''' </summary>
        Public Function CreateFlippedHorizontalSurface() As Surface
            Return Derived(SdlGfx.zoomSurface(Me.Handle, -1, 1, SdlGfx.SMOOTHING_OFF))
        End Function

        Private Shared Function Derived(ByVal handle As IntPtr) As Surface
            If handle = IntPtr.Zero Then Throw New SdlException(Sdl.SDL_GetError())
            Return New Surface(handle, True)
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            SyncLock Native.Gate
                If Me.OwnsHandle AndAlso Me.Handle <> IntPtr.Zero Then Sdl.SDL_FreeSurface(Me.Handle)
                Me.Handle = IntPtr.Zero
            End SyncLock
        End Sub

    End Class

    Public Class SurfaceCollection
        Inherits List(Of Surface)
    End Class

    Public Enum Styles
        Bold = SdlTtf.TTF_STYLE_BOLD
    End Enum

    Public Class Font
        Implements IDisposable

        Friend Handle As IntPtr

        Public Sub New(ByVal fileName As String, ByVal pointSize As Integer)
            If SdlTtf.TTF_WasInit() = 0 AndAlso SdlTtf.TTF_Init() <> 0 Then Throw New SdlException(SdlTtf.TTF_GetError())
            Me.Handle = SdlTtf.TTF_OpenFont(WindowsPath.Resolve(fileName), pointSize)
            If Me.Handle = IntPtr.Zero Then Throw New SdlException(fileName & ": " & SdlTtf.TTF_GetError())
        End Sub

        Public WriteOnly Property Style() As Styles
            Set(ByVal value As Styles)
                SdlTtf.TTF_SetFontStyle(Me.Handle, value)
            End Set
        End Property

        Public Sub Dispose() Implements IDisposable.Dispose
            SyncLock Native.Gate
                If Me.Handle <> IntPtr.Zero Then SdlTtf.TTF_CloseFont(Me.Handle)
                Me.Handle = IntPtr.Zero
            End SyncLock
        End Sub

    End Class

End Namespace
