' Stand-in for SDL.NET (SdlDotNet), written for Atomic Fury over Debian's Tao.Sdl: the error it
' raises, the SDL subsystems started on first use, and the lock shared by every native call that
' reads or frees a surface, since the game's timers change sprites from thread-pool threads while
' the main loop draws them.
Imports Tao.Sdl

Namespace SdlDotNet

    Public Class SdlException
        Inherits Exception

        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub
    End Class

    Friend Module Native

        Friend ReadOnly Gate As New Object

        ''' <summary>
        ''' Starts an SDL subsystem (video or audio) once; SDL counts repeated starts itself.
        ''' </summary>
        Friend Sub StartSubsystem(ByVal flags As Integer)
            If Sdl.SDL_WasInit(flags) = 0 AndAlso Sdl.SDL_InitSubSystem(flags) <> 0 Then
                Throw New SdlException(Sdl.SDL_GetError())
            End If
        End Sub

    End Module

End Namespace

Namespace SdlDotNet.Windows

    ''' <summary>
    ''' Opens file names written for Windows: either separator, and each part matched without
    ''' regard to case when no entry of that exact name exists.
    ''' </summary>
    Public Module WindowsPath

        Public Function Resolve(ByVal fileName As String) As String
            Dim path As String = If(fileName.StartsWith("/"), "/", "")
            For Each part As String In fileName.Split("\"c, "/"c)
                If part = "" Then Continue For
                Dim folder As String = If(path = "", ".", path)
                Dim candidate As String = IO.Path.Combine(path, part)
                If Not IO.File.Exists(candidate) AndAlso Not IO.Directory.Exists(candidate) AndAlso IO.Directory.Exists(folder) Then
                    For Each entry As String In IO.Directory.GetFileSystemEntries(folder)
                        If String.Equals(IO.Path.GetFileName(entry), part, StringComparison.OrdinalIgnoreCase) Then
                            candidate = IO.Path.Combine(path, IO.Path.GetFileName(entry))
                            Exit For
                        End If
                    Next
                End If
                path = candidate
            Next
            Return path
        End Function

    End Module

End Namespace
