' Holds a bullet's top-left position, speed and fixed 8 by 18 size, and turns them into a hit
' rectangle and a yellow, orange-outlined bar drawn at that spot.
Option Strict On
Option Explicit On

Imports System.Drawing.Drawing2D

Public Class Bullet
    Public Property X As Integer
    Public Property Y As Integer

    Public Property Speed As Integer = 10

    Public ReadOnly Property Width As Integer = 8
    Public ReadOnly Property Height As Integer = 18

    Public Sub New(ByVal x As Integer, ByVal y As Integer, ByVal speed As Integer)
        Me.X = x
        Me.Y = y
        ' The initial value of 10 is always replaced by this argument.
        Me.Speed = speed
    End Sub

    Public ReadOnly Property Bounds As Rectangle
        Get
            ' Rebuilt on each read from the current X and Y, so it follows moves; X=100, Y=50
            ' covers 100 to 108 across and 50 to 68 down.
            Return New Rectangle(X, Y, Width, Height)
        End Get
    End Property

    Public Sub Draw(ByVal g As Graphics)
        g.FillRectangle(Brushes.Yellow, X, Y, Width, Height)
        g.DrawRectangle(Pens.Orange, X, Y, Width, Height)
    End Sub
End Class
