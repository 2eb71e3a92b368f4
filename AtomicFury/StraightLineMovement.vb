Imports System.Drawing

''' <summary>
''' Steps a position along the straight line from a start to a destination, a fixed number of
''' pixels a step; the last step lands exactly on the destination.
''' </summary>
Public Class StraightLineMovement

    Public Position As Point

    Private ReadOnly Start As Point
    Private ReadOnly Destination As Point
    Private ReadOnly PixelsPerStep As Integer
    Private ReadOnly Length As Double
    Private Travelled As Double = 0

    Public Sub New(ByVal start As Point, ByVal destination As Point, ByVal pixelsPerStep As Integer)
        Me.Start = start
        Me.Position = start
        Me.Destination = destination
        Me.PixelsPerStep = pixelsPerStep
        Me.Length = Math.Sqrt((destination.X - start.X) ^ 2 + (destination.Y - start.Y) ^ 2)
    End Sub

    ''' <summary>
    ''' Moves one step and returns whether the destination is reached.
    ''' </summary>
    Public Function MoveOneStep() As Boolean
        Me.Travelled = Math.Min(Me.Travelled + Me.PixelsPerStep, Me.Length)
        Dim share As Double = If(Me.Length = 0, 1, Me.Travelled / Me.Length)
        Me.Position = New Point(Me.Start.X + CInt((Me.Destination.X - Me.Start.X) * share), Me.Start.Y + CInt((Me.Destination.Y - Me.Start.Y) * share))
        Return Me.Travelled >= Me.Length
    End Function

End Class
