' Builds fonts from the bundled Tuffy TrueType file: plain at 10, 12 and 16 points, and bold at 12
' by setting Bold on a new font. Every call returns a new Font object.
Imports SdlDotNet.Graphics


Public Class FontFactory

    Public Shared Function PlainExtraSmall() As Font
        Return New Font("resources\fonts\Tuffy.ttf", 10)
    End Function

    Public Shared Function PlainSmall() As Font
        Return New Font("resources\fonts\Tuffy.ttf", 12)
    End Function

    Public Shared Function BoldSmall() As Font
        Dim font As New Font("resources\fonts\Tuffy.ttf", 12)
        font.Style = Styles.Bold
        Return font
    End Function

    Public Shared Function Plain16pt() As Font
        Return New Font("resources\fonts\Tuffy.ttf", 16)
    End Function

End Class
