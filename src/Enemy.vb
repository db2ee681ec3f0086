Option Strict On
Option Explicit On

Imports System.Drawing.Drawing2D

Public Class Enemy
    Public Property X As Integer
    Public Property Y As Integer

    Public Property Speed As Integer

    Public Property Width As Integer = 44
    Public Property Height As Integer = 50

    ' For simple "AI" variation (not used in collision)
    Public Property Seed As Integer

    ' One shared label font, so a draw makes no new GDI font that is never disposed.
    Private Shared labelFont As New Font("Consolas", 10, FontStyle.Bold)

    Public Sub New(ByVal x As Integer, ByVal y As Integer, ByVal speed As Integer)
        Me.X = x
        Me.Y = y
        Me.Speed = speed
        ' Next(1000) excludes its bound, so Seed is in 0 to 999.
        Me.Seed = New Random().Next(1000)
    End Sub

    ''' <summary>
    ''' Width and Height are read on every call, so changing these settable sizes also changes the
    ''' hit box.
    ''' </summary>
    Public ReadOnly Property Bounds As Rectangle
        Get
            Return New Rectangle(X, Y, Width, Height)
        End Get
    End Property

    Public Sub Draw(ByVal g As Graphics)
        ' Alien body
        g.FillRectangle(Brushes.IndianRed, X, Y, Width, Height)
        ' The outline is drawn after the fill so the border stays on top.
        g.DrawRectangle(Pens.Black, X, Y, Width, Height)

        ' Label
        g.DrawString("EN", labelFont, Brushes.Black, X + 6, Y + 14)
    End Sub
End Class
