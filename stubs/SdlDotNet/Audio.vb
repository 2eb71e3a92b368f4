' Stand-in for SDL.NET's SdlDotNet.Audio, written for Atomic Fury: a sound loaded and played
' through SDL_mixer by way of Debian's Tao.Sdl. With no sound card, SDL_AUDIODRIVER=dummy lets the
' mixer open.
Imports SdlDotNet.Windows
Imports Tao.Sdl

Namespace SdlDotNet.Audio

    Public Class Sound

        Private Shared MixerOpen As Boolean = False
        Private ReadOnly Chunk As IntPtr

        Public Sub New(ByVal fileName As String)
            OpenMixer()
            Me.Chunk = SdlMixer.Mix_LoadWAV(WindowsPath.Resolve(fileName))
            If Me.Chunk = IntPtr.Zero Then Throw New SdlException(fileName & ": " & SdlMixer.Mix_GetError())
        End Sub

        ''' <summary>
        ''' Plays once on the first free channel.
        ''' </summary>
        Public Sub Play()
            SdlMixer.Mix_PlayChannel(-1, Me.Chunk, 0)
        End Sub

        Private Shared Sub OpenMixer()
            If MixerOpen Then Return
            Native.StartSubsystem(Sdl.SDL_INIT_AUDIO)
            If SdlMixer.Mix_OpenAudio(SdlMixer.MIX_DEFAULT_FREQUENCY, CShort(SdlMixer.MIX_DEFAULT_FORMAT), SdlMixer.MIX_DEFAULT_CHANNELS, 1024) <> 0 Then
                Throw New SdlException(SdlMixer.Mix_GetError())
            End If
            MixerOpen = True
        End Sub

    End Class

End Namespace
