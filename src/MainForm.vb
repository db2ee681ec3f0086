Option Strict On
Option Explicit On

Public Class MainForm
    Inherits Form

    Friend Property Player As PlayerShip
    Friend Property Bullets As New List(Of Bullet)
    Friend Property Enemies As New List(Of Enemy)
    Friend Property PowerUps As New List(Of PowerUp)
    Friend Property Held As New HashSet(Of Keys)
    ''' <summary>
    ''' Each Tick runs one StepGame on the UI thread, and Interval doubles as the step's length in
    ''' game milliseconds.
    ''' </summary>
    Friend WithEvents GameTimer As New Timer With {.Interval = 20}

    ' Game time in ms, counted by ticks so that cooldown and spawning follow the loop.
    Private elapsed As Integer
    ' Far in the past, so the first shot is not held back.
    Private lastShot As Integer = Integer.MinValue \ 2
    Private rnd As New Random()

    Public Sub New()
        Text = "Racing Fighter"
        ClientSize = New Size(480, 640)
        DoubleBuffered = True
        ' The ship is built at the origin and then placed, because centring needs its size; it
        ' ends centred, 10 px above the bottom.
        Player = New PlayerShip(0, 0)
        Player.X = (ClientSize.Width - Player.Width) \ 2
        Player.Y = ClientSize.Height - Player.Height - 10
        GameTimer.Start()
    End Sub

    Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
        ' Movement and firing poll Held on every tick, so a key acts for as long as it is down
        ' rather than on key repeat.
        Held.Add(e.KeyCode)
    End Sub

    Protected Overrides Sub OnKeyUp(ByVal e As KeyEventArgs)
        Held.Remove(e.KeyCode)
    End Sub

    ''' <summary>
    ''' The order matters: steer, fire, spawn, move, cull, then bullet, enemy and power-up
    ''' collisions, then the game-over check. It is Friend so tests can step the game directly.
    ''' </summary>
    Friend Sub StepGame() Handles GameTimer.Tick
        elapsed += GameTimer.Interval

        If Held.Contains(Keys.Left) Then Player.X -= Player.Speed
        If Held.Contains(Keys.Right) Then Player.X += Player.Speed
        If Held.Contains(Keys.Up) Then Player.Y -= Player.Speed
        If Held.Contains(Keys.Down) Then Player.Y += Player.Speed
        ' The clamp keeps the ship fully inside the client area; at X = 2 with a larger Speed, X
        ' becomes 0.
        Player.X = Math.Max(0, Math.Min(ClientSize.Width - Player.Width, Player.X))
        Player.Y = Math.Max(0, Math.Min(ClientSize.Height - Player.Height, Player.Y))

        ' lastShot starts at half of Integer.MinValue, so this subtraction stays within Integer
        ' range.
        If Held.Contains(Keys.Space) AndAlso elapsed - lastShot >= Player.FireCooldown Then
            Dim shot As New Bullet(0, 0, 10)
            ' The bullet is centred on the ship with its bottom edge on the ship's top; a 40-wide
            ' ship at X 220 and a 4-wide bullet give X 238.
            shot.X = Player.X + (Player.Width - shot.Width) \ 2
            shot.Y = Player.Y - shot.Height
            Bullets.Add(shot)
            lastShot = elapsed
        End If

        ' Spawning happens only when elapsed lands on a whole second, which is every 50th 20 ms
        ' step.
        If elapsed Mod 1000 = 0 Then
            Dim foe As New Enemy(0, 0, rnd.Next(2, 5))
            foe.X = rnd.Next(ClientSize.Width - foe.Width)
            foe.Y = -foe.Height
            Enemies.Add(foe)
        End If

        For Each b In Bullets
            b.Y -= b.Speed
        Next
        For Each foe In Enemies
            foe.Y += foe.Speed
            ' Seed sets each enemy's own phase of a small side-to-side sway.
            foe.X += CInt(Math.Sin((foe.Y + foe.Seed) / 30.0) * 2)
        Next
        For Each p In PowerUps
            p.Y += p.Speed
        Next
        ' Culling runs before collisions, so objects that left the window cannot be hit or caught
        ' on this tick.
        Bullets.RemoveAll(Function(b) b.Y + b.Height < 0)
        Enemies.RemoveAll(Function(foe) foe.Y > ClientSize.Height)
        PowerUps.RemoveAll(Function(p) p.Y > ClientSize.Height)

        ' The loop runs over a copy because Bullets shrinks inside it; each bullet removes only
        ' the first enemy it overlaps, and a removed enemy cannot absorb later bullets.
        For Each b In Bullets.ToList()
            Dim hit As Enemy = Enemies.Find(Function(foe) foe.Bounds.IntersectsWith(b.Bounds))
            If hit IsNot Nothing Then
                Bullets.Remove(b)
                Enemies.Remove(hit)
                If rnd.Next(4) = 0 Then PowerUps.Add(New PowerUp(hit.X, hit.Y))
            End If
        Next

        ' FindAll returns a new list, so removing from Enemies while looping is allowed; the
        ' shield absorbs one hit, so two enemies in one tick take the shield and then a life.
        For Each foe In Enemies.FindAll(Function(x) x.Bounds.IntersectsWith(Player.Bounds))
            Enemies.Remove(foe)
            If Player.HasShield Then Player.HasShield = False Else Player.Lives -= 1
        Next

        For Each p In PowerUps.FindAll(Function(x) x.Bounds.IntersectsWith(Player.Bounds))
            PowerUps.Remove(p)
            Select Case p.Type
                Case PowerUpType.ExtraLife
                    Player.Lives += 1
                Case PowerUpType.RapidFire
                    ' The cooldown is halved with a 100 ms floor: 400 gives 200, then 100, then
                    ' stays at 100.
                    Player.FireCooldown = Math.Max(100, Player.FireCooldown \ 2)
                Case PowerUpType.Shield
                    Player.HasShield = True
            End Select
        Next

        ' Invalidate still runs after the stop, so the final frame shows GAME OVER.
        If Player.Lives <= 0 Then GameTimer.Stop()
        Invalidate()
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        Dim g As Graphics = e.Graphics
        Bullets.ForEach(Sub(b) b.Draw(g))
        Enemies.ForEach(Sub(foe) foe.Draw(g))
        PowerUps.ForEach(Sub(p) p.Draw(g))
        Player.Draw(g)
        g.DrawString("Lives: " & Player.Lives, Font, Brushes.Black, 8, 8)
        If Player.Lives <= 0 Then
            Using big As New Font(Font.FontFamily, 28, FontStyle.Bold)
                g.DrawString("GAME OVER", big, Brushes.Red, 120, 280)
            End Using
        End If
    End Sub
End Class
