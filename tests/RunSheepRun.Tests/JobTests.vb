Imports System.IO
Imports Microsoft.Xna.Framework
Imports Microsoft.Xna.Framework.Graphics
Imports Xunit

''' <summary>
''' One test for each job of the game, in the game as the player runs it.
''' </summary>
Public Class JobTests

    ''' <summary>
    ''' Reads every private Texture2D and SpriteFont field of both the game and the menu by
    ''' reflection, so a newly added asset field is checked without changing this test. The window
    ''' is expected to be 480 by 800, the menu is expected to be active, and the four arrow buttons
    ''' must each have a texture.
    ''' </summary>
    <Fact>
    Public Sub Start_OpensA480x800WindowOnTheMenuWithEveryAssetLoaded()
        Using oGame = Spel.Start()
            Assert.Equal(480, oGame.GraphicsDevice.PresentationParameters.BackBufferWidth)
            Assert.Equal(800, oGame.GraphicsDevice.PresentationParameters.BackBufferHeight)
            Dim oMenu = Veld(oGame, "moMenu")
            Assert.True(oMenu.Active)
            For Each o In New Object() {oGame, oMenu}
                For Each f In o.GetType().GetFields(Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
                    If f.FieldType Is GetType(Texture2D) OrElse f.FieldType Is GetType(SpriteFont) Then
                        Assert.True(f.GetValue(o) IsNot Nothing, f.Name & " is not loaded")
                    End If
                Next
            Next
            For Each naam In {"moLeft", "moUp", "moDown", "moRight"}
                Assert.NotNull(Veld(oGame, naam).Texture)
            Next
        End Using
    End Sub

    <Fact>
    Public Sub HowToPlay_OpensTheInstructionsAndBackClosesThem()
        ' The tap at (240, 350) is expected to open the instructions together with their Back
        ' button, and the tap at (240, 625) to close them again.
        Using oGame = Spel.Start()
            Dim oMenu = Veld(oGame, "moMenu")
            Tik(oGame, 240, 350)
            Assert.True(Veld(oMenu, "mbHowToPlay"))
            Assert.True(Veld(oMenu, "mbBack"))
            ' Tik releases the button without running a frame, so this frame sees the button up,
            ' and the next tap starts as a fresh touch.
            oGame.RunOneFrame()
            Tik(oGame, 240, 625)
            Assert.False(Veld(oMenu, "mbHowToPlay"))
            Assert.True(oMenu.Active)
        End Using
    End Sub

    <Fact>
    Public Sub Highscores_FirstRunWritesTheTenDefaultsAndShowsThemHighestFirst()
        ' Deletes the saved file first, so the ten defaults come from a first run. The expected
        ' text shows that Highscore.ToString gives Name;Score.
        WisHighscores()
        Using oGame = Spel.Start()
            Dim oMenu = Veld(oGame, "moMenu")
            Tik(oGame, 240, 460)
            Assert.True(Veld(oMenu, "mbHighscores"))
            oGame.RunOneFrame()
            Dim lijst As List(Of RunSheepRun.Highscore) = oMenu.Highscores
            Assert.Equal("Red;1000 Green;800 Blue;600 Green;400 Yellow;300 Orange;250 Purple;200 Grey;150 Black;100 White;50",
                         String.Join(" ", lijst))
            ' Checks the file as well as the menu: exactly the ten defaults were written to it.
            Assert.Equal(10, RunSheepRun.Highscore.GetAllHighScores().Count)
            Tik(oGame, 240, 625)
            Assert.False(Veld(oMenu, "mbHighscores"))
        End Using
    End Sub

    <Fact>
    Public Sub Play_StartsANewGameWithTheSheepInTheMiddle()
        Using oGame = Spel.Start()
            ' (240, 240) is the Play button, and Speel taps the same point.
            Tik(oGame, 240, 240)
            Assert.False(Veld(oGame, "moMenu").Active)
            Dim oSchaap = Veld(oGame, "moSchaap")
            Assert.Equal(New Vector2(240, 310), oSchaap.Position)
            Assert.Equal(3, oSchaap.Life)
            Assert.Equal(0, oSchaap.Score)
            Assert.Equal(1, oSchaap.Level)
            Assert.NotNull(Veld(oGame, "moKool"))
            oGame.RunOneFrame()
            ' The easy spawn interval is only checked after one frame of the new game, when it is
            ' 1.5 seconds at level 1.
            Assert.Equal(TimeSpan.FromSeconds(1.5), Veld(oGame, "moSpawnObject").EasySpawnTime)
        End Using
    End Sub

    <Fact>
    Public Sub Move_HoldingAnArrowSpeedsTheSheepUpToSevenAndReleasingStopsIt()
        Using oGame = Spel.Start()
            Speel(oGame)
            Dim oSchaap = Veld(oGame, "moSchaap")
            Dim bron = Veld(oSchaap.Animation, "sourceRect")
            ' (420, 770) is the right arrow. Speed grows by 1 per frame (see SheepRules), so after
            ' 8 frames it has reached its cap of 7.
            Houd(oGame, 420, 770)
            Try
                Frames(oGame, 8)
                Assert.Equal(7.0F, oSchaap.Speed.X)
                Assert.True(oSchaap.KijktNaarRechts)
                Assert.True(Veld(oGame, "moRight").Active)
                Assert.False(Veld(oGame, "moLeft").Active)
                Assert.NotEqual(bron, Veld(oSchaap.Animation, "sourceRect"))
            Finally
                ' Los is in Finally because miKnoppen is a shared module field, so a failing
                ' assert would otherwise leave the button held for the tests that follow.
                Los()
            End Try
            Assert.True(oSchaap.Position.X > 240)
            ' From 7 the speed falls by 1 per frame and reaches 0 after 7 frames, so 8 frames are
            ' enough.
            Frames(oGame, 8)
            Assert.Equal(Vector2.Zero, oSchaap.Speed)
            Assert.False(Veld(oGame, "moRight").Active)

            oSchaap.Position = New Vector2(240, 600)
            ' (300, 770) is the down arrow. Fifteen frames carry the sheep from y 600 past the
            ' bottom of the field, so it ends clamped at 640, the lower bound that
            ' TheFieldHoldsTheSheep checks.
            Houd(oGame, 300, 770)
            Try
                Frames(oGame, 15)
            Finally
                Los()
            End Try
            Assert.Equal(640.0F, oSchaap.Position.Y)
            Assert.Same(Veld(oGame, "mtSchaapDown"), oSchaap.Animation.Texture)
        End Using
    End Sub

    <Fact>
    Public Sub Eat_TheCabbageAddsItsPointsPlacesANewOneAndRaisesTheLevel()
        Using oGame = Spel.Start()
            Speel(oGame)
            Dim oSchaap = Veld(oGame, "moSchaap")
            oSchaap.Score = 45
            Dim oKool = Veld(oGame, "moKool")
            oKool.Position = oSchaap.Position
            ' Each update uses a zero GameTime, which moves nothing but refreshes the rectangles
            ' the hit test compares (see AnimationRules). The fresh cabbage is worth 10, so 45 +
            ' 10 = 55, which passes 50 and gives level 2.
            oKool.Update(New GameTime())
            oSchaap.Update(New GameTime())
            Roep(oGame, "ControleerHitTestSchaapKool", New GameTime())
            Roep(oGame, "UpdateLevelStats")
            Assert.Equal(55, oSchaap.Score)
            Assert.Equal(2, oSchaap.Level)
            Assert.NotSame(oKool, Veld(oGame, "moKool"))
            ' Level 2 is expected to raise the easy spawn interval from 1.5 to 2 seconds.
            Assert.Equal(TimeSpan.FromSeconds(2), Veld(oGame, "moSpawnObject").EasySpawnTime)
            ' A fox that has left the field leaves the level's spawn intervals as they are.
            oGame.PlaatsVijand(RunSheepRun.Type.EASY, 2)
            Dim vossen As List(Of RunSheepRun.Fox) = Veld(oGame, "moEnemies")
            vossen.Last.Position = New Vector2(-200, 300)
            Frames(oGame, 2)
            Assert.Equal(TimeSpan.FromSeconds(2), Veld(oGame, "moSpawnObject").EasySpawnTime)
        End Using
    End Sub

    <Fact>
    Public Sub Foxes_ComeInThreeKindsAndOneOnTheSheepCostsALife()
        Using oGame = Spel.Start()
            Speel(oGame)
            Dim vossen = Veld(oGame, "moEnemies")
            vossen.Clear()
            ' A total time of 15 seconds is expected to spawn one fox of each kind: the list holds
            ' three, with top speeds 7, 4 and 2 in that order.
            oGame.UpdateEnemiesSpawn(New GameTime(TimeSpan.FromSeconds(15), TimeSpan.Zero))
            Assert.Equal({7, 4, 2}, {vossen(0).MaxSpeed, vossen(1).MaxSpeed, vossen(2).MaxSpeed})
            Dim kleuren = {"mtZwart", "mtBlauw", "mtOranje"}
            For i As Integer = 0 To 2
                Dim oTextuur = vossen(i).Animation.Texture
                ' Each kind has a colour pair of textures (black, blue, orange), and a fox may
                ' face either way, so either texture of its pair is accepted.
                Assert.True(oTextuur Is Veld(oGame, kleuren(i) & "Horizontaal") OrElse oTextuur Is Veld(oGame, kleuren(i) & "Verticaal"))
            Next

            VosOpSchaap(oGame)
            ' A fox on the sheep is expected to take one life, from 3 to 2, and to leave the sheep
            ' invulnerable.
            Frames(oGame, 2)
            Dim oSchaap = Veld(oGame, "moSchaap")
            Assert.Equal(2, oSchaap.Life)
            Assert.True(oSchaap.Invulnerable)
        End Using
    End Sub

    <Fact>
    Public Sub GameOver_AtNoLivesShowsTheVeilAndExitOrBackReturnsToTheMenu()
        Using oGame = Spel.Start()
            Dim oMenu = Veld(oGame, "moMenu")
            ' Runs both ways out (a tap on Exit, then Back) on the same game, which also checks
            ' that a second game can start after the first ends.
            For Each bBack In {False, True}
                Speel(oGame)
                Veld(oGame, "moSchaap").Life = 1
                VosOpSchaap(oGame)
                Frames(oGame, 2)
                Assert.True(Veld(oGame, "mbGameOver"))
                Verlaat(oGame, bBack)
                Assert.True(oMenu.Active)
            Next
        End Using
    End Sub

    <Fact>
    Public Sub Highscore_ANewHighscoreAsksForANameAndSavesIt()
        WisHighscores()
        Dim oIn = Console.In
        Using oGame = Spel.Start()
            Speel(oGame)
            Dim oSchaap = Veld(oGame, "moSchaap")
            ' 500 beats the fourth default, 400, so it should land at index 3. The cabbage is
            ' moved off the field so that eating it cannot change the score.
            oSchaap.Score = 500
            oSchaap.Life = 1
            Veld(oGame, "moKool").Position = New Vector2(-500, -500)
            VosOpSchaap(oGame)
            Console.SetIn(New StringReader("Bertha" & ChrW(233) & "OfTheHighMeadow" & vbLf))
            Try
                Frames(oGame, 3)
            Finally
                ' Console.In is restored in Finally so that later tests do not read from this
                ' reader.
                Console.SetIn(oIn)
            End Try
            Dim oMenu = Veld(oGame, "moMenu")
            Assert.True(oMenu.Active)
            ' Opening the highscores screen is what fills the menu's list that is checked next.
            Tik(oGame, 240, 460)
            Assert.Equal("Bertha*OfTheHig;500", oMenu.Highscores(3).ToString())
            Assert.Equal(oMenu.Highscores(3), RunSheepRun.Highscore.GetAllHighScores()(3))
        End Using
    End Sub

    <Fact>
    Public Sub Pause_BackPausesResumeGoesOnAndExitOrBackLeaves()
        Using oGame = Spel.Start()
            Dim oMenu = Veld(oGame, "moMenu")
            For Each bBack In {False, True}
                Speel(oGame)
                Back(oGame)
                Assert.True(Veld(oGame, "mbPauze"))
                Dim oKool = Veld(oGame, "moKool")
                ' While paused, the cabbage's Secondes must not advance over two frames. The tap
                ' at (240, 580) is Resume.
                Dim seconden As TimeSpan = oKool.Secondes
                Frames(oGame, 2)
                Assert.Equal(seconden, oKool.Secondes)
                Tik(oGame, 240, 580)
                Assert.False(Veld(oGame, "mbPauze"))
                Back(oGame)
                Verlaat(oGame, bBack)
                Assert.True(oMenu.Active)
            Next
        End Using
    End Sub

    <Fact>
    Public Sub Quit_BackOnTheMenuClosesTheGame()
        Using oGame = Spel.Start()
            Dim bGesloten As Boolean
            ' Back on the menu should end the game, which the test observes through the Exiting
            ' event.
            AddHandler oGame.Exiting, Sub() bGesloten = True
            Back(oGame)
            Assert.True(bGesloten)
        End Using
    End Sub

    <Fact>
    Public Sub Ads_TheBannerFollowsTheMenuAndAnAdErrorSwitchesToAdDuplex()
        Using oGame = Spel.Start()
            Assert.Equal(Veld(oGame, "moMenu").AdRectangle, oGame.moAdGraphic.DisplayRectangle)
            Assert.False(oGame.mbDuplex)
            Speel(oGame)
            Assert.True(oGame.mbDuplex)
            Assert.Equal(Veld(oGame, "moMenu").AdRectangle, oGame.moAdGraphic.DisplayRectangle)
        End Using
    End Sub
End Class
