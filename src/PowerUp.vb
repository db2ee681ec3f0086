' Defines the three pickup kinds and a falling pickup that takes a random kind when it is made.
' One Random and one font are shared by every instance. Draw colours and labels a circle by kind,
' and Bounds is the square around that circle.
Option Strict On
Option Explicit On

Imports System.Drawing.Drawing2D

Public Enum PowerUpType
    ExtraLife
    RapidFire
    Shield
End Enum

Public Class PowerUp
    Public Property X As Integer
    Public Property Y As Integer
    Public Property Speed As Integer = 2

    Public Property Width As Integer = 26
    Public Property Height As Integer = 26

    Public Property Type As PowerUpType

    ''' <summary>
    ''' One generator shared by all pickups, so each construction takes the next value from a single
    ''' sequence.
    ''' </summary>
    Private Shared rnd As New Random()

    ' One shared label font, so a draw makes no new GDI font that is never disposed.
    Private Shared labelFont As New Font("Consolas", 8, FontStyle.Bold)

    Public Sub New(ByVal x As Integer, ByVal y As Integer)
        Me.X = x
        Me.Y = y

        ' Random type
        Dim roll As Integer = rnd.Next(100)
        ' Next(100) gives 0 to 99: 0 to 39 is ExtraLife (40%), 40 to 74 RapidFire (35%), 75 to 99
        ' Shield (25%); a roll of 75 gives Shield.
        If roll < 40 Then
            Type = PowerUpType.ExtraLife
        ElseIf roll < 75 Then
            Type = PowerUpType.RapidFire
        Else
            Type = PowerUpType.Shield
        End If
    End Sub

    Public ReadOnly Property Bounds As Rectangle
        Get
            Return New Rectangle(X, Y, Width, Height)
        End Get
    End Property

    Public Sub Draw(ByVal g As Graphics)
        Select Case Type
            Case PowerUpType.ExtraLife
                g.FillEllipse(Brushes.Pink, X, Y, Width, Height)
                g.DrawString("+1", labelFont, Brushes.White, X + 4, Y + 6)
            Case PowerUpType.RapidFire
                g.FillEllipse(Brushes.LimeGreen, X, Y, Width, Height)
                g.DrawString("RF", labelFont, Brushes.Black, X + 4, Y + 6)
            Case PowerUpType.Shield
                g.FillEllipse(Brushes.Cyan, X, Y, Width, Height)
                g.DrawString("SH", labelFont, Brushes.Black, X + 4, Y + 6)
        End Select

        ' The black outline goes on after the fill for every kind.
        g.DrawEllipse(Pens.Black, X, Y, Width, Height)
    End Sub
End Class
