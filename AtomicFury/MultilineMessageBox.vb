Imports SdlDotNet.Graphics
Imports SdlDotNet.Graphics.Sprites
Imports System.Drawing

Public Class MultilineMessageBox
    Dim TextSprites(4) As TextSprite
    Dim InactiveLineFont As SdlDotNet.Graphics.Font = FontFactory.PlainSmall
    Dim ActiveLineFont As SdlDotNet.Graphics.Font = FontFactory.BoldSmall
    Public Sub New(ByVal position As Point)
        For lineIndex = 0 To TextSprites.Length - 1
            Me.TextSprites(lineIndex) = New TextSprite("", InactiveLineFont, Color.White, True, New Point(position.X, position.Y + (lineIndex * 20)))
        Next
        Me.TextSprites(4).Font = ActiveLineFont
        ClearText()
    End Sub
    Public Sub Draw(ByRef display As Surface)
        For Each textSprite As TextSprite In Me.TextSprites
            display.Blit(textSprite)
        Next
    End Sub
    Private Sub ClearText()
        For Each textSprite As TextSprite In Me.TextSprites
            textSprite.Text = ""
        Next
    End Sub
    ''' <summary>
    ''' Scrolls up one line: the top message is dropped, each other line moves up, and the new text
    ''' takes the bold bottom line.
    ''' </summary>
    Public Sub AddTextToBuffer(ByVal text As String)
        Me.TextSprites(0).Text = Me.TextSprites(1).Text
        Me.TextSprites(1).Text = Me.TextSprites(2).Text
        Me.TextSprites(2).Text = Me.TextSprites(3).Text
        Me.TextSprites(3).Text = Me.TextSprites(4).Text
        Me.TextSprites(4).Text = text
    End Sub
End Class
