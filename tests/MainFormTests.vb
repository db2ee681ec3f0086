Option Strict On
Option Explicit On

' The form needs a display: run under xvfb-run.
Public Class MainFormTests
    <Fact>
    Public Sub StartsWithShipAtBottomCentreAndLoopRunning()
        Using form As New MainForm()
            Assert.Equal("Racing Fighter", form.Text)
            Assert.Equal(form.ClientSize.Width \ 2, form.Player.X + form.Player.Width \ 2)
            ' The constructor leaves the ship 10 px above the bottom, so its top is within one
            ' ship height of the edge.
            Assert.True(form.Player.Y > form.ClientSize.Height - 2 * form.Player.Height)
            Assert.True(form.GameTimer.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub ArrowKeysSteerInsideTheWindow()
        Using form As New MainForm()
            Dim x As Integer = form.Player.X
            form.Held.Add(Keys.Left)
            form.StepGame()
            Assert.Equal(x - form.Player.Speed, form.Player.X)
            ' Left is still held, so the next step goes past the edge and the clamp pins X to 0.
            form.Player.X = 2
            form.StepGame()
            Assert.Equal(0, form.Player.X)
        End Using
    End Sub

    <Fact>
    Public Sub SpaceFiresFromTheNoseOncePerCooldown()
        Using form As New MainForm()
            form.Held.Add(Keys.Space)
            ' The first step fires at once because lastShot starts far in the past.
            form.StepGame()
            Dim shot As Bullet = Assert.Single(form.Bullets)
            Assert.Equal(form.Player.X + form.Player.Width \ 2, shot.X + shot.Width \ 2)
            Dim y As Integer = shot.Y
            ' At 40 ms only 20 ms have passed since the shot, so there is no second bullet; the
            ' first has moved up by its Speed.
            form.StepGame()
            Assert.Single(form.Bullets)
            Assert.Equal(y - shot.Speed, shot.Y)
            ' This brings the total to FireCooldown / Interval steps: with a cooldown of 400,
            ' elapsed is 400, only 380 ms after the shot, so there is still one bullet; the next
            ' step makes the gap 400 and fires.
            For i As Integer = 3 To form.Player.FireCooldown \ form.GameTimer.Interval
                form.StepGame()
            Next
            Assert.Single(form.Bullets)
            form.StepGame()
            Assert.Equal(2, form.Bullets.Count)
            ' With its bottom at 0, the next upward move puts it above the window and culling
            ' removes it.
            shot.Y = -shot.Height
            form.StepGame()
            Assert.DoesNotContain(shot, form.Bullets)
        End Using
    End Sub

    <Fact>
    Public Sub EnemiesAppearAtTopMoveDownAndLeaveAtBottom()
        Using form As New MainForm()
            ' Fifty steps reach elapsed 1000, when the spawn happens; the same step already moves
            ' the enemy down once, hence Speed minus Height.
            For i As Integer = 1 To 1000 \ form.GameTimer.Interval
                form.StepGame()
            Next
            Dim foe As Enemy = Assert.Single(form.Enemies)
            Assert.Equal(foe.Speed - foe.Height, foe.Y)
            form.StepGame()
            Assert.Equal(2 * foe.Speed - foe.Height, foe.Y)
            ' The next spawn is at 2000 ms, so moving this enemy past the bottom empties the list.
            foe.Y = form.ClientSize.Height
            form.StepGame()
            Assert.Empty(form.Enemies)
            ' Seed 47 puts this enemy at the peak of its sway.
            foe = New Enemy(200, 0, 0) With {.Seed = 47}
            form.Enemies.Add(foe)
            form.StepGame()
            Assert.Equal(202, foe.X)
        End Using
    End Sub

    <Fact>
    Public Sub BulletShootsDownEnemy()
        Using form As New MainForm()
            form.Enemies.Add(New Enemy(100, 100, 0))
            ' The bullet moves up 10 before the collision check and then overlaps the stationary
            ' enemy, so both are removed.
            form.Bullets.Add(New Bullet(110, 150, 10))
            form.StepGame()
            Assert.Empty(form.Enemies)
            Assert.Empty(form.Bullets)
        End Using
    End Sub

    <Fact>
    Public Sub EnemyHitCostsALifeOrTheShield()
        Using form As New MainForm()
            Dim ship As PlayerShip = form.Player
            ' Without a shield the hit costs one life; with a shield, the next hit only removes
            ' the shield.
            form.Enemies.Add(New Enemy(ship.X, ship.Y, 0))
            form.StepGame()
            Assert.Equal(2, ship.Lives)
            ship.HasShield = True
            form.Enemies.Add(New Enemy(ship.X, ship.Y, 0))
            form.StepGame()
            Assert.Empty(form.Enemies)
            Assert.Equal(2, ship.Lives)
            Assert.False(ship.HasShield)
        End Using
    End Sub

    <Fact>
    Public Sub ShotDownEnemiesSometimesLeavePowerUpsThatFall()
        Using form As New MainForm()
            ' Pairs are 1000 px apart, wider than the window, so each bullet can reach only its
            ' own enemy; with a one-in-four drop per hit, all 60 or none dropping is very
            ' unlikely.
            For i As Integer = 0 To 59
                form.Enemies.Add(New Enemy(i * 1000, 100, 0))
                form.Bullets.Add(New Bullet(i * 1000, 150, 10))
            Next
            form.StepGame()
            Assert.InRange(form.PowerUps.Count, 1, 59)
            Dim drop As PowerUp = form.PowerUps(0)
            form.StepGame()
            ' Sway changes only X, so the enemy and its drop stay at Y 100; the drop then falls by
            ' its Speed.
            Assert.Equal(100 + drop.Speed, drop.Y)
            drop.Y = form.ClientSize.Height
            form.StepGame()
            Assert.DoesNotContain(drop, form.PowerUps)
        End Using
    End Sub

    <Fact>
    Public Sub CaughtPowerUpsApplyByType()
        Using form As New MainForm()
            Dim ship As PlayerShip = form.Player
            For Each kind As PowerUpType In {PowerUpType.ExtraLife, PowerUpType.RapidFire, PowerUpType.Shield}
                ' Speed 0 keeps each power-up on the ship, so one is caught per step.
                form.PowerUps.Add(New PowerUp(ship.X, ship.Y) With {.Type = kind, .Speed = 0})
                form.StepGame()
            Next
            Assert.Empty(form.PowerUps)
            Assert.Equal(4, ship.Lives)
            Assert.True(ship.FireCooldown < 400)
            Assert.True(ship.HasShield)
        End Using
    End Sub

    <Fact>
    Public Sub LastLifeLostStopsTheLoop()
        Using form As New MainForm()
            form.Player.Lives = 1
            form.Enemies.Add(New Enemy(form.Player.X, form.Player.Y, 0))
            ' The collision drops Lives to 0, which stops the timer within the same step.
            form.StepGame()
            Assert.Equal(0, form.Player.Lives)
            Assert.False(form.GameTimer.Enabled)
        End Using
    End Sub
End Class
