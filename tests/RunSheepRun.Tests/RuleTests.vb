Imports System.IO
Imports System.IO.IsolatedStorage
Imports Microsoft.Xna.Framework
Imports Microsoft.Xna.Framework.Graphics
Imports RunSheepRun
Imports Xunit

''' <summary>
''' The rules that the jobs rest on, grouped by the part that holds them.
''' </summary>
Public Class HighscoreRules
    <Fact>
    Public Sub ASavedListReadsBackHighestFirstAndAtMostTen()
        ' Twelve scores are saved in no order, and only the highest ten come back, sorted, so 10
        ' and 5 are dropped.
        WisHighscores()
        Dim lijst As New List(Of Highscore)
        For Each score In {30, 700, 5, 1200, 90, 450, 60, 800, 10, 300, 999, 20}
            lijst.Add(New Highscore(score, "N" & score))
        Next
        Highscore.SchrijfAlleHighscoresWeg(lijst)
        Dim gelezen = Highscore.GetAllHighScores()
        Assert.Equal({1200, 999, 800, 700, 450, 300, 90, 60, 30, 20}, gelezen.Select(Function(h) h.Score))
        Assert.Equal("N1200", gelezen(0).Name)
    End Sub

    <Fact>
    Public Sub ALineWithoutASemicolonOrANumberStillTakesAPlace()
        ' Writes the file directly. The first line has no semicolon and the second has no number,
        ' and both are still expected to take a place, with score 0.
        Using writer As New StreamWriter(IsolatedStorageFile.GetUserStoreForApplication().CreateFile(Highscore.HIGHSCORE_FILENAME))
            writer.WriteLine("geen puntkomma")
            writer.WriteLine("Geen getal;tien")
            For score As Integer = 2 To 9
                writer.WriteLine("N;" & score)
            Next
        End Using
        Dim gelezen = Highscore.GetAllHighScores()
        Assert.Equal({9, 8, 7, 6, 5, 4, 3, 2, 0, 0}, gelezen.Select(Function(h) h.Score))
        ' The two zero entries are compared in name order because their relative order is not
        ' fixed. The line without a semicolon yields a name of Nothing, which sorts first.
        Assert.Equal({Nothing, "Geen getal"}, gelezen.Skip(8).Select(Function(h) h.Name).OrderBy(Function(n) n))
    End Sub
End Class

Public Class SheepRules
    ''' <summary>
    ''' Only the 33 ms elapsed time is used, and speed changes by 1 per update whatever that time
    ''' is.
    ''' </summary>
    Private ReadOnly moFrame As New GameTime(TimeSpan.Zero, TimeSpan.FromMilliseconds(33))

    <Fact>
    Public Sub SpeedGrowsToMaxSpeedFallsBackToZeroAndOppositeKeysCancel()
        Dim oSchaap As New Sheep
        oSchaap.Initialize(New Vector2(240, 310), Nothing, 7)
        Dim snelheden As New List(Of Single)
        oSchaap.Right = True
        For i As Integer = 1 To 16
            If i = 9 Then oSchaap.SetDirectionsFalse()
            oSchaap.Update(moFrame)
            snelheden.Add(oSchaap.Speed.X)
        Next
        ' Speed rises by 1 per update to 7 and holds there. After SetDirectionsFalse at update 9
        ' it falls by 1 per update and stays at 0.
        Assert.Equal({1.0F, 2, 3, 4, 5, 6, 7, 7, 6, 5, 4, 3, 2, 1, 0, 0}, snelheden)

        oSchaap.Left = True
        oSchaap.Right = True
        oSchaap.Update(moFrame)
        ' With Left and Right both held, the two pushes cancel, so speed stays 0.
        Assert.Equal(0.0F, oSchaap.Speed.X)
    End Sub

    <Fact>
    Public Sub TheFieldHoldsTheSheep()
        Using oGame = Spel.Start()
            Dim oSchaap = Veld(oGame, "moSchaap")
            oSchaap.Position = New Vector2(-10, 900)
            Roep(oGame, "ControleerSchaapInRuimte")
            ' (-10, 900) clamps to (0, 640) and (600, 20) clamps to (430, 80), so the field allows
            ' x from 0 to 430 and y from 80 to 640.
            Assert.Equal(New Vector2(0, 640), oSchaap.Position)
            oSchaap.Position = New Vector2(600, 20)
            Roep(oGame, "ControleerSchaapInRuimte")
            Assert.Equal(New Vector2(430, 80), oSchaap.Position)
        End Using
    End Sub

    <Fact>
    Public Sub ScoreSetsTheLevel()
        Dim oSchaap As New Sheep
        Dim levels As New List(Of Integer)
        For Each score In {50, 51, 120}
            oSchaap.Score = score
            levels.Add(oSchaap.Level)
        Next
        ' A score of 50 is still level 1, 51 is level 2, and 120 is level 3.
        Assert.Equal({1, 2, 3}, levels)
    End Sub

    <Fact>
    Public Sub InvulnerabilityEndsOnceItsTwoSecondsHaveRunOut()
        Dim oSchaap As New Sheep
        oSchaap.Initialize(New Vector2(240, 310), Nothing, 7)
        oSchaap.Invulnerable = True
        oSchaap.InvulnerableTime = TimeSpan.FromSeconds(2)
        ' Invulnerability counts down by elapsed time: 1.9 s of the 2 s leaves it on, and the next
        ' 0.1 s uses it up exactly.
        oSchaap.Update(New GameTime(TimeSpan.Zero, TimeSpan.FromSeconds(1.9)))
        Assert.True(oSchaap.Invulnerable)
        oSchaap.Update(New GameTime(TimeSpan.Zero, TimeSpan.FromSeconds(0.1)))
        Assert.False(oSchaap.Invulnerable)
    End Sub
End Class

Public Class KoolRules
    <Fact>
    Public Sub PointsFallFromTenToOneAndNeverBelow()
        Using oGame = Spel.Start()
            Dim oKool = Veld(oGame, "moKool")
            Dim punten As New List(Of Integer) From {oKool.Points}
            For Each seconden In {0.4, 5, 4.5, 1}
                oKool.Secondes = TimeSpan.FromSeconds(seconden)
                punten.Add(oKool.Points)
            Next
            ' Points are expected to be 10 at first and after 0.4 s, 5 at the next setting, then
            ' 1, and they stay at 1 rather than dropping to 0.
            Assert.Equal({10, 10, 5, 1, 1}, punten)
        End Using
    End Sub
End Class

Public Class FoxRules
    <Fact>
    Public Sub AFoxFromEachEdgeEntersTheFieldMovingAwayFromIt()
        Using oGame = Spel.Start()
            Dim oTextuur As Texture2D = Veld(oGame, "mtOranjeHorizontaal")
            Dim weg = {New Vector2(1, 0), New Vector2(-1, 0), New Vector2(0, 1), New Vector2(0, -1)}
            For rand As Integer = 0 To 3
                Dim oVos As New Fox(rand, oTextuur, 2, RunSheepRun.Type.EASY, SpriteEffects.None)
                Dim vStart = oVos.Position
                oVos.Update(New GameTime())
                ' Edges 0 to 3 start a fox moving right, left, down and up. At speed 2, one update
                ' moves it 2 pixels in that direction, and its rectangle already overlaps
                ' Fox.ruimte.
                Assert.Equal(weg(rand) * 2, oVos.Position - vStart)
                Assert.True(oVos.Animation.destinationRect.Intersects(Fox.ruimte), "fox from edge " & rand)
            Next
        End Using
    End Sub

    <Fact>
    Public Sub AFoxThatLeavesTheFieldIsFlaggedAndNoLongerUpdated()
        Using oGame = Spel.Start()
            Dim vossen As List(Of Fox) = Veld(oGame, "moEnemies")
            vossen.Clear()
            oGame.PlaatsVijand(RunSheepRun.Type.EASY, 2)
            vossen(0).Position = New Vector2(-200, 300)
            Roep(oGame, "UpdateEnemiesMovement", New GameTime())
            ' A fox moved to x -200 is flagged on the next movement pass, and after that its
            ' position is expected to stay where it is.
            Assert.True(vossen(0).Verwijderen)
            Dim vPositie = vossen(0).Position
            Roep(oGame, "UpdateEnemiesMovement", New GameTime())
            Assert.Equal(vPositie, vossen(0).Position)
        End Using
    End Sub
End Class

Public Class GameRules
    <Fact>
    Public Sub AFoxTakesOneLifePerHitAndNoneWhileInvulnerable()
        Using oGame = Spel.Start()
            Dim oSchaap As Sheep = Veld(oGame, "moSchaap")
            oSchaap.Update(New GameTime())
            For i As Integer = 1 To 2
                ' Two foxes are placed on the sheep, and each animation is updated so its
                ' rectangle is current. One hit pass then costs only one life, and the second pass
                ' costs none, because the sheep is invulnerable by then.
                VosOpSchaap(oGame).Animation.Update(New GameTime())
            Next
            Roep(oGame, "ControleerHitTestWolven", New GameTime())
            Assert.Equal(2, oSchaap.Life)
            Roep(oGame, "ControleerHitTestWolven", New GameTime())
            Assert.Equal(2, oSchaap.Life)
        End Using
    End Sub

    <Fact>
    Public Sub AScoreEqualToTheLowestOfTheTenIsNoHighscore()
        Using oGame = Spel.Start()
            Dim oSchaap As Sheep = Veld(oGame, "moSchaap")
            Dim lijst As List(Of Highscore) = Veld(oGame, "moHighscores")
            ' A score equal to the tenth entry does not count as a highscore, while one point more
            ' does.
            oSchaap.Score = lijst.Last.Score
            Roep(oGame, "CheckForHighScore")
            Assert.False(Veld(oGame, "mbHighscore"))
            oSchaap.Score += 1
            Roep(oGame, "CheckForHighScore")
            Assert.True(Veld(oGame, "mbHighscore"))
        End Using
    End Sub

    <Fact>
    Public Sub AnEmptyNameSavesNothingAndShowsTheWarning()
        WisHighscores()
        Dim oUit = Console.Out
        Using oGame = Spel.Start()
            Veld(oGame, "moSchaap").Score = 5000
            Dim oMelding As New StringWriter
            Console.SetOut(oMelding)
            Try
                Roep(oGame, "SubmitHighscore", "")
            Finally
                Console.SetOut(oUit)
            End Try
            Assert.Contains("Something went wrong", oMelding.ToString())
            Assert.Equal(1000, Highscore.GetAllHighScores()(0).Score)
            Assert.Equal(1000, Veld(oGame, "moHighscores")(0).Score)
        End Using
    End Sub
End Class

Public Class AnimationRules
    <Fact>
    Public Sub FramesStepOnlyWhileLoopingAndWrapAtFrameCount()
        Dim oAnimatie As New Animation
        oAnimatie.Initialize(Nothing, New Vector2(100, 200), 50, 60, 3, 24, Color.White, True)
        Dim frames As New List(Of Integer)
        For i As Integer = 1 To 5
            If i = 4 Then oAnimatie.Looping = False
            ' Each 30 ms update passes the 24 frame time and steps one frame of width 50. X goes
            ' 50, 100, then wraps to 0 after three frames, and once Looping is off it stays at 0.
            oAnimatie.Update(New GameTime(TimeSpan.Zero, TimeSpan.FromMilliseconds(30)))
            frames.Add(CType(Veld(oAnimatie, "sourceRect"), Rectangle).X)
        Next
        Assert.Equal({50, 100, 0, 0, 0}, frames)
    End Sub

    <Fact>
    Public Sub TheFrameIsCentredOnPosition()
        Dim oAnimatie As New Animation
        oAnimatie.Initialize(Nothing, New Vector2(100, 200), 50, 60, 3, 24, Color.White, False)
        oAnimatie.Update(New GameTime())
        ' A 50 by 60 frame at (100, 200) is drawn from (100 - 25, 200 - 30), which is (75, 170).
        Assert.Equal(New Rectangle(75, 170, 50, 60), oAnimatie.destinationRect)
    End Sub
End Class
