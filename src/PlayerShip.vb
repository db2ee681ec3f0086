' Models the player's ship: position, fixed 40 by 60 size, speed, lives, a firing cooldown value
' and a shield flag, all read and set from outside. Bounds gives the box for hit tests. Draw
' paints a diamond inside that box with a cockpit, plus a translucent ring when the shield flag is
' set.
Option Strict On
Option Explicit On

Imports System.Drawing.Drawing2D

Public Class PlayerShip
    Public Property X As Integer
    Public Property Y As Integer

    Public ReadOnly Property Width As Integer = 40
    Public ReadOnly Property Height As Integer = 60

    Public Property Speed As Integer = 6

    Public Property Lives As Integer = 3

    ' Firing cooldown timer (ms)
    Public Property FireCooldown As Integer = 400

    ' Shield active flag
    Public Property HasShield As Boolean = False

    Public Sub New(ByVal x As Integer, ByVal y As Integer)
        Me.X = x
        Me.Y = y
    End Sub
    Public ReadOnly Property Bounds As Rectangle
        Get
            Return New Rectangle(X, Y, Width, Height)
        End Get
    End Property

    Public Sub Draw(ByVal g As Graphics)
        ' Simple ship shape: body polygon + cockpit
        Dim pts() As Point = {
            New Point(X + Width \ 2, Y),          ' nose top
            New Point(X + Width, Y + Height \ 2), ' right wing
            New Point(X + Width \ 2, Y + Height), ' tail
            New Point(X, Y + Height \ 2)          ' left wing
        }

        g.FillPolygon(Brushes.DodgerBlue, pts)
        g.DrawPolygon(Pens.Black, pts)

        ' Cockpit
        g.FillEllipse(Brushes.LightBlue, X + 10, Y + 10, 20, 20)

        ' Shield ring (if active)
        If HasShield Then
            ' Alpha 120 of 255 keeps the ring see-through. The pen is disposed after one draw, and
            ' the ring reaches 8 pixels past each side, outside Bounds.
            Using pen As New Pen(Color.FromArgb(120, Color.Cyan), 4)
                g.DrawEllipse(pen, X - 8, Y - 8, Width + 16, Height + 16)
            End Using
        End If
    End Sub

End Class
