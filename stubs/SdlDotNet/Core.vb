' Stand-in for SDL.NET's SdlDotNet.Core, written for Atomic Fury: takes SDL's events one at a time
' by way of Debian's Tao.Sdl and raises the matching .NET event.
Imports System.Drawing
Imports SdlDotNet.Input
Imports Tao.Sdl

Namespace SdlDotNet.Core

    Public Class QuitEventArgs
        Inherits EventArgs
    End Class

    Public NotInheritable Class Events

        Public Shared Event Quit As EventHandler(Of QuitEventArgs)
        Public Shared Event KeyboardUp As EventHandler(Of KeyboardEventArgs)
        Public Shared Event MouseMotion As EventHandler(Of MouseMotionEventArgs)
        Public Shared Event MouseButtonUp As EventHandler(Of MouseButtonEventArgs)

        ''' <summary>
        ''' SDL_QUIT, which Visual Basic can't name beside the function SDL_Quit.
        ''' </summary>
        Private Const QuitEventType As Integer = 12

        Private Sub New()
        End Sub

        ''' <summary>
        ''' Takes one waiting event, if any, and raises its event; other kinds are taken and dropped.
        ''' Returns whether an event was taken.
        ''' </summary>
        Public Shared Function Poll() As Boolean
            Dim e As Sdl.SDL_Event
            If Sdl.SDL_PollEvent(e) = 0 Then Return False
            Select Case e.type
                Case QuitEventType
                    RaiseEvent Quit(Nothing, New QuitEventArgs)
                Case Sdl.SDL_KEYUP
                    RaiseEvent KeyboardUp(Nothing, New KeyboardEventArgs(CType(e.key.keysym.sym, Key)))
                Case Sdl.SDL_MOUSEMOTION
                    RaiseEvent MouseMotion(Nothing, New MouseMotionEventArgs(New Point(e.motion.x, e.motion.y)))
                Case Sdl.SDL_MOUSEBUTTONUP
                    RaiseEvent MouseButtonUp(Nothing, New MouseButtonEventArgs(New Point(e.button.x, e.button.y)))
            End Select
            Return True
        End Function

    End Class

End Namespace
