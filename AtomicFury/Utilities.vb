' Provides the game's random numbers, the damage rolled for each warhead size, and the mouse
' pointer. RandomNumberProvider drives every chance roll, and WarheadDamageProvider rolls its
' damage through it. Cursor is a lazily built single object that swaps between two pointer images.
Imports System.Drawing
Imports SdlDotNet
Imports SdlDotNet.Graphics
Imports SdlDotNet.Graphics.Sprites


Public Class RandomNumberProvider

    ''' <summary>
    ''' One shared Random serves every call, so repeated calls draw from a single sequence instead
    ''' of creating a new generator each time.
    ''' </summary>
    Private Shared RandomProvider As New Random

    Public Shared Function GetRandomNumber(ByVal minValue As Integer, ByVal maxValue As Integer) As Integer
        ' Random.Next excludes its upper bound, so adding 1 makes maxValue inclusive. For example,
        ' GetRandomNumber(1, 3) returns 1, 2 or 3, and Game's (-5, 5) covers eleven values.
        Return RandomProvider.Next(minValue, maxValue + 1)
    End Function

    Public Shared Function CheckIfChanceOccurs(ByVal percentChance As Integer) As Boolean

        ' 1 to 100 is 100 values tested with <=, so a chance of p succeeds p times in 100: 0 never
        ' and 100 always.
        Dim randomValue As Integer = GetRandomNumber(1, 100)

        If randomValue <= percentChance Then
            Return True
        Else
            Return False
        End If

    End Function

End Class

Public Class WarheadDamageProvider

    Public Shared Function CalculateDamage(ByVal warheadType As MissileAndWarheadTypes) As Integer

        ' Any type other than the four sizes, such as None, leaves damage at 0. The ranges
        ' overlap, so a Large roll of 30 can be lower than a Medium roll of 35.
        Dim damage As Integer = 0
        If warheadType = MissileAndWarheadTypes.Small Then
            damage = RandomNumberProvider.GetRandomNumber(15, 20)
        ElseIf warheadType = MissileAndWarheadTypes.Medium Then
            damage = RandomNumberProvider.GetRandomNumber(20, 35)
        ElseIf warheadType = MissileAndWarheadTypes.Large Then
            damage = RandomNumberProvider.GetRandomNumber(30, 65)
        ElseIf warheadType = MissileAndWarheadTypes.ExtraLarge Then
            damage = RandomNumberProvider.GetRandomNumber(60, 100)
        End If

        Return damage

    End Function

End Class

Public Class Cursor

    Private Shared _instance As Cursor

    ''' <summary>
    ''' The point where the sprite is drawn by Draw. Callers set it directly.
    ''' </summary>
    Public Position As Point

    Enum PointerType
        Standard
        Target
    End Enum

    Private _status As PointerType

    Private CursorSprite As Sprite
    Private StandardPointerSurface As Surface
    Private TargetPointerSurface As Surface

#Region "Properties"

    Public Property Status() As PointerType
        Get
            Return _status
        End Get
        Set(ByVal value As PointerType)
            ' The sprite's surface is replaced only when the status actually changes.
            If _status <> value Then
                If value = PointerType.Standard Then
                    CursorSprite.Surface = StandardPointerSurface
                ElseIf value = PointerType.Target Then
                    CursorSprite.Surface = TargetPointerSurface
                End If
            End If
            _status = value
        End Set
    End Property

#End Region

#Region "Methods"

    ''' <summary>
    ''' Starts on the standard pointer, matching the default Status.
    ''' </summary>
    Private Sub New()
        StandardPointerSurface = New Surface("Resources\images\cursor\pointer.png")
        TargetPointerSurface = New Surface("Resources\images\cursor\target.png")
        CursorSprite = New Sprite(StandardPointerSurface)
    End Sub

    Public Sub Draw(ByRef display As Surface)
        ' Draws whichever pointer surface Status last selected.
        display.Blit(CursorSprite, Me.Position)
    End Sub

#End Region

#Region "Shared Methods"

    ''' <summary>
    ''' The first call loads both pointer images, and later calls reuse them. The private
    ''' constructor leaves this as the only way to get a Cursor.
    ''' </summary>
    Public Shared Function Instance() As Cursor
        If _instance Is Nothing Then _instance = New Cursor
        Return _instance
    End Function

#End Region

End Class
