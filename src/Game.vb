' Drives a portrait 480x800 touch game: a Sheep is steered with four on-screen arrow columns
' inside a playing field, scores a Kool's Points on contact, and loses lives when it touches Fox
' enemies that spawn on level-dependent timers. Each frame, Update either hands control to the
' Menu or reads touch input, advances the Kool, the Sheep and the foxes, resolves collisions and
' spawns new foxes. Draw renders the same state in layers, with the pause or game-over overlay on
' top. The mbPauze, mbGameOver and mbHighscore flags, together with moMenu.Active, select which
' path runs, and ResetGame returns them, the sheep and the fox list to a fresh game. A banner ad
' uses the menu's ad rectangle and switches to AdDuplex after the ad control reports an error.
Imports System
Imports System.Collections.Generic
Imports System.Linq
Imports System.Threading

Imports Microsoft.Xna.Framework.Audio
Imports Microsoft.Xna.Framework
Imports Microsoft.Xna.Framework.Graphics
Imports Microsoft.Xna.Framework.Input
Imports Microsoft.Xna.Framework.Input.Touch
Imports Microsoft.Advertising
Imports Microsoft.Advertising.Mobile.Xna
Imports Microsoft.Advertising.Mobile

Imports Microsoft.Devices.Sensors
Imports Microsoft.Xna.Framework.GamerServices

Imports AdDuplex.Xna

''' <summary>
''' Keeps all game state in fields; New sets the Shared instance field to the object being
''' constructed.
''' </summary>
Public Class Game
    Inherits Microsoft.Xna.Framework.Game

    ' ADVERTISING => GEKREGEN VAN SUPPORT

    ' ---------------------------------------------------------- Declaraties ----------------------------------------------

    'DisplayOrientation: Alleen weergeven als het telefoon vel verticaal wordt weergeven.
    'IsFullScreen: Het scherm van de telefoon is 480x800; op een desktop is dat een venster van 480x800.
    'PreferedBackBufferWidth/Height: Op resolutie 480x800.

    Public WithEvents graphics As GraphicsDeviceManager
    ''' <summary>
    ''' Created in LoadContent; Draw uses it between Begin and End, and Menu.Draw receives the same
    ''' batch.
    ''' </summary>
    Private WithEvents spriteBatch As SpriteBatch
    ''' <summary>
    ''' Stays Nothing when Motion.IsSupported reports no support on the device.
    ''' </summary>
    Private moMotion As Microsoft.Devices.Sensors.Motion
    ''' <summary>
    ''' While moMenu.Active is True, Update and Draw hand the whole frame to the menu and return
    ''' early.
    ''' </summary>
    Dim moMenu As Menu

    ' Advertisement
    Public Shared instance As Game
    ''' <summary>
    ''' Passed both to AdGameComponent.Initialize and to the AdDuplex AdManager.
    ''' </summary>
    Dim ApplicationId As String = "YOUR_APPLICATION_ID"
    ReadOnly AdUnitId As String = "YOUR_AD_UNIT_ID"
    ''' <summary>
    ''' Its DisplayRectangle is copied from moMenu.AdRectangle every frame, and its two events
    ''' toggle mbDuplex.
    ''' </summary>
    Public moAdGraphic As DrawableAd
    Public adDuplex As Global.AdDuplex.Xna.AdManager


    'Leden die zorgen voor de levenscyclus van de figuren en items in het spel.
    Dim moSchaap As Sheep
    ''' <summary>
    ''' Replaced by a new instance as soon as the sheep touches it, so after LoadContent it is only
    ''' Nothing inside ControleerHitTestSchaapKool.
    ''' </summary>
    Dim moKool As Kool

    'Texures van de bewegingspijlen
    Dim moUp As Arrow
    Dim moDown As Arrow
    Dim moLeft As Arrow
    Dim moRight As Arrow

    Dim mtKool As Texture2D

    'Texures van de schaap
    Dim mtSchaapHorizontaal As Texture2D
    Dim mtSchaapUp As Texture2D
    Dim mtSchaapDown As Texture2D

    Dim mtOranjeVerticaal As Texture2D
    Dim mtOranjeHorizontaal As Texture2D

    Dim mtBlauwVerticaal As Texture2D
    Dim mtBlauwHorizontaal As Texture2D

    Dim mtZwartVerticaal As Texture2D
    Dim mtZwartHorizontaal As Texture2D

    'Texture van de achtergrond
    Dim mtBgTextures As Texture2D
    ''' <summary>
    ''' Drawn at the origin as a full-screen layer under the pause and game-over buttons and text.
    ''' </summary>
    Dim mtEmptyTextures As Texture2D

    Dim mtResume As Texture2D
    Dim mtExit As Texture2D

    'Time span die aangeeft op welke tijd een vijand moet komen.
    Dim mtspEnemyTimeSpan As TimeSpan

    'List met alle vijanden die op het veld rond lopen.
    Dim moEnemies As List(Of Fox)

    ' Texts voor de tekstuele info in het spel.
    Dim mfHighTower As SpriteFont
    Dim mfHighTowerBig As SpriteFont
    Dim mfHighTowerMedium As SpriteFont
    Dim mfSegoe As SpriteFont

    ''' <summary>
    ''' The playing field, also handed to Fox through Fox.ruimte; it clamps the sheep and decides
    ''' when a fox is marked for removal.
    ''' </summary>
    Dim mrRuimte As Rectangle

    'RandomGenerator voor de initialisatie van nieuwe kool
    Dim moRandomGenerator As Random
    ''' <summary>
    ''' Holds the three spawn intervals and the time each fox type last spawned; UpdateLevelStats
    ''' rewrites the intervals on every unpaused frame.
    ''' </summary>
    Dim moSpawnObject As SpawnEnemiesStats

    ' Controleert of de game gepauzeerd of niet is.
    Dim mbPauze As Boolean = False
    ''' <summary>
    ''' Set by ControleerHitTestWolven when lives reach zero; it stops the simulation block in
    ''' Update and shows the game-over overlay.
    ''' </summary>
    Dim mbGameOver As Boolean = False
    ''' <summary>
    ''' Set by CheckForHighScore; the same Update pass then asks for a name, saves it and returns to
    ''' the menu.
    ''' </summary>
    Dim mbHighscore As Boolean = False
    ''' <summary>
    ''' True after the ad control reported an error, which makes Draw show the AdDuplex banner; a
    ''' later AdRefreshed sets it back to False.
    ''' </summary>
    Public mbDuplex As Boolean = False
    ' Highscore List
    Dim moHighscores As List(Of Highscore)

    ' ---------------------------------------------------------- Initialisatie ----------------------------------------------
    Public Sub New()
        ' Stores the object being constructed in the Shared field before anything else runs.
        instance = Me
        Me.graphics = New GraphicsDeviceManager(Me)
        Me.Content.RootDirectory = "Content"
        ' 333333 ticks of 100 ns is about 33.3 ms, so the fixed-step loop aims at roughly 30
        ' Update calls per second.
        Me.TargetElapsedTime = TimeSpan.FromTicks(333333)
        ' While the app is inactive, the framework waits one second between frames.
        Me.InactiveSleepTime = TimeSpan.FromSeconds(1)

        If Motion.IsSupported Then
            moMotion = New Motion()
        End If

        Window.AllowUserResizing = False
        graphics.IsFullScreen = False
        ' Portrait only; the hard-coded coordinates below (field from y 80, HUD at y 710, arrows
        ' from y 730) assume this 480x800 buffer.
        graphics.SupportedOrientations = DisplayOrientation.Portrait
        graphics.PreferredBackBufferHeight = 800
        graphics.PreferredBackBufferWidth = 480

    End Sub

    ''' <summary>
    ''' Creates what LoadContent, Update and Draw use. The graphics device already exists here;
    ''' MyBase.Initialize calls LoadContent.
    ''' </summary>
    Protected Overrides Sub Initialize()
        ' Must exist before LoadContent runs, because InitialiseerKool and PlaatsVijand both draw
        ' from it.
        moRandomGenerator = New Random

        ' Het speelveld: onder de banner van 80 px, boven de HUD (y 710) en de pijlen (y 730).
        mrRuimte = New Rectangle(0, 80, 480, 620)
        ' Shared field on Fox, so every fox uses the same field rectangle.
        Fox.ruimte = mrRuimte

        ' Same three intervals as level 1 in UpdateLevelStats.
        moSpawnObject = New SpawnEnemiesStats(TimeSpan.FromSeconds(1.5), TimeSpan.FromSeconds(5.5), TimeSpan.FromSeconds(14))
        moEnemies = New List(Of Fox)
        moSchaap = New Sheep

        ' The menu gets the same list object; ResetGame loads it again after a game.
        moHighscores = Highscore.GetAllHighScores()
        moMenu = New Menu
        moMenu.Content = Content
        moMenu.Highscores = moHighscores
        ' The ad created below is placed at moMenu.AdRectangle, so the menu is set up before it.
        moMenu.LoadContent()
        ' Het spel opent op het menu.
        moMenu.Active = True

        ' Advertisement
        AdGameComponent.Initialize(Me, ApplicationId)
        ' The handlers added below switch Draw between this ad and the AdDuplex banner.
        moAdGraphic = AdGameComponent.Current.CreateAd(AdUnitId, moMenu.AdRectangle)
        AddHandler moAdGraphic.AdRefreshed, AddressOf moAdGraphic_AdRefreshed
        AddHandler moAdGraphic.ErrorOccurred, AddressOf moAdGraphic_ErrorOccurred
        ' Its LoadContent, Update and Draw are called by hand from this class's own LoadContent,
        ' Update and Draw.
        adDuplex = New Global.AdDuplex.Xna.AdManager(Me, ApplicationId)

        ' Lettertypes
        mfHighTower = Content.Load(Of SpriteFont)("Fonts\HighTower")
        mfHighTowerBig = Content.Load(Of SpriteFont)("Fonts\HighTowerBig")
        mfHighTowerMedium = Content.Load(Of SpriteFont)("Fonts\HighTowerMedium")
        mfSegoe = Content.Load(Of SpriteFont)("Fonts\Segoe")

        ' De pijlen: vier kolommen van 120 px onder y 730, zie ControleerInput.
        moLeft = New Arrow(Content.Load(Of Texture2D)("Sprites\arrow-left"), New Rectangle(0, 730, 120, 70))
        moUp = New Arrow(Content.Load(Of Texture2D)("Sprites\arrow-up"), New Rectangle(120, 730, 120, 70))
        moDown = New Arrow(Content.Load(Of Texture2D)("Sprites\arrow-down"), New Rectangle(240, 730, 120, 70))
        moRight = New Arrow(Content.Load(Of Texture2D)("Sprites\arrow-right"), New Rectangle(360, 730, 120, 70))

        ' Must stay last, because it triggers LoadContent, which needs the random generator, fox
        ' list and sheep created above.
        MyBase.Initialize()
    End Sub

    ' ---------------------------------------------------------- Opbouw ----------------------------------------------
    Protected Overrides Sub LoadContent()
        ' Only valid once the graphics device exists, which is why it is created here and not in
        ' New.
        Me.spriteBatch = New SpriteBatch(Me.GraphicsDevice)

        ' ----------------------------------------------- Initialisatie Inhoud ---------------------------------------------
        mtBgTextures = Me.Content.Load(Of Texture2D)("Overige\bg")

        'Kool Initialisatie
        mtKool = Me.Content.Load(Of Texture2D)("Sprites\kool")
        ' Needs mtKool loaded on the line above.
        InitialiseerKool()

        'Schaap initialisatie
        mtSchaapDown = Me.Content.Load(Of Texture2D)("Sprites\schaap-down")
        mtSchaapHorizontaal = Me.Content.Load(Of Texture2D)("Sprites\schaap-left")
        mtSchaapUp = Me.Content.Load(Of Texture2D)("Sprites\schaap-up")
        ' PreferredBackBufferWidth / 2 gives 240 (the / operator yields a Double), so the sheep
        ' starts at (240, 310), the same spot ResetGame uses.
        moSchaap.Initialize(New Vector2(graphics.PreferredBackBufferWidth / 2, 310), mtSchaapDown, 7)

        ' Arrows texture
        mtBlauwHorizontaal = Me.Content.Load(Of Texture2D)("Sprites\blauw-horizontaal")
        mtZwartHorizontaal = Me.Content.Load(Of Texture2D)("Sprites\zwart-horizontaal")
        mtOranjeHorizontaal = Me.Content.Load(Of Texture2D)("Sprites\oranje-horizontaal")

        mtBlauwVerticaal = Me.Content.Load(Of Texture2D)("Sprites\blauw-verticaal")
        mtZwartVerticaal = Me.Content.Load(Of Texture2D)("Sprites\zwart-verticaal")
        mtOranjeVerticaal = Me.Content.Load(Of Texture2D)("Sprites\oranje-verticaal")

        mtExit = Me.Content.Load(Of Texture2D)("Overige\exit")
        mtResume = Me.Content.Load(Of Texture2D)("Overige\resume")

        ' Puts one easy fox at speed 2 on the field before the first game; the orange textures it
        ' uses are loaded above.
        PlaatsVijand(Type.EASY, 2)
        mtEmptyTextures = Content.Load(Of Texture2D)("Overige/empty")

        adDuplex.LoadContent()

    End Sub

    Protected Overrides Sub UnloadContent()

    End Sub

    ' ---------------------------------------------------------- Loop ----------------------------------------------
    Protected Overrides Sub Update(gameTime As GameTime)
        ' Runs before the menu check, so the ad follows the menu rectangle during play as well.
        moAdGraphic.DisplayRectangle = moMenu.AdRectangle

        ' The menu path skips input, collisions and the manual ad updates below.
        If moMenu.Active Then
            moMenu.Update(gameTime)
            MyBase.Update(gameTime)
            Return
        End If

        ' Input runs first, so pause or exit flags set by a touch already apply to the rest of
        ' this frame.
        ControleerInput(gameTime)
        ' ControleerInput has already handled Back while paused or over; here Back while playing
        ' pauses the game, and in the other states the thread sleeps 200 ms before the flag is
        ' set.
        If GamePad.GetState(PlayerIndex.One).Buttons.Back = ButtonState.Pressed Then
            If mbGameOver Or mbPauze Then Thread.Sleep(200)
            mbPauze = True
        End If

        ' Runs on every game-over frame until mbHighscore becomes True.
        If mbGameOver Then
            CheckForHighScore()
        End If

        Dim result As IAsyncResult
        ' Draw is called directly so the current frame is on screen before the keyboard appears.
        If mbHighscore Then
            Draw(gameTime)

            Thread.Sleep(500)

            ' EndShowKeyboardInput on the next line blocks this thread until the keyboard closes,
            ' so the game loop stalls while the player types.
            result = Guide.BeginShowKeyboardInput(PlayerIndex.One, "You've got a highscore!", "Enter you name please to submit your highscore", "", Nothing, Nothing)

            SubmitHighscore(Guide.EndShowKeyboardInput(result))

            moMenu.Active = True
            ' Clears mbHighscore and mbGameOver, so the name prompt appears only once per game.
            ResetGame()

        End If

        ' Elke deel van de game die enkel gaat worden uitgevoerd wanneer het spel niet gepauzeerd of gestopt is.
        If Not (mbPauze Or mbGameOver) Then
            ' Order matters: the sheep is moved, then clamped, then tested against the Kool and
            ' the foxes at its clamped position.
            moKool.Update(gameTime)
            moSchaap.Update(gameTime) ' => Move + InvulnerableTime
            ControleerSchaapInRuimte()
            ControleerHitTestSchaapKool(gameTime)
            ControleerHitTestWolven(gameTime)

            ' Any intervals set inside this call are replaced by UpdateLevelStats on the next
            ' line, before the spawn check reads them.
            UpdateEnemiesMovement(gameTime) ' => Tevens Verwijderen invoegen
            UpdateLevelStats()
            UpdateEnemiesSpawn(gameTime)
        End If

        ' Both ad components are updated even while paused or after game over.
        adDuplex.Update(gameTime)
        AdGameComponent.Current.Update(gameTime)
        MyBase.Update(gameTime)
    End Sub

    Protected Overrides Sub Draw(gameTime As GameTime)
        ' The menu draws itself completely; none of the game layers below are drawn.
        If moMenu.Active Then
            moMenu.Draw(gameTime, spriteBatch, mfHighTower, mfHighTowerBig, mfHighTowerMedium, mfSegoe)

            MyBase.Draw(gameTime)
            Return
        End If

        ' Layers are drawn in call order: background, arrows, HUD, sheep and Kool, foxes, then
        ' overlays on top.
        spriteBatch.Begin()
        spriteBatch.Draw(mtBgTextures, Vector2.Zero, Color.White)

        ' Alleen wanneer het speelveld niet verborgen wordt door de pauze state kunnen de pijlen aangeduid worden en getekend. Zie ControleerInput functie
        ' Deze pijlen representeren de touchCollectie en indiceert aan waar men effectief op geklikt heeft. Functie zie CotroleerInput & PijlenTekenen
        If Not (mbPauze Or mbGameOver) Then
            ' Active arrows are tinted white and the rest black; while paused or after game over,
            ' the arrows are not drawn.
            pijlenTekenen(spriteBatch)
        End If

        ' Draw HUD
        spriteBatch.DrawString(mfHighTower, "Level: " & moSchaap.Level.ToString, New Vector2(33, 710), New Color(10, 10, 10))
        spriteBatch.DrawString(mfHighTower, "Score: " & moSchaap.Score.ToString, New Vector2(187, 710), New Color(10, 10, 10))
        spriteBatch.DrawString(mfHighTower, "Lives: " & moSchaap.Life.ToString, New Vector2(360, 710), New Color(10, 10, 10))

        ' Draw Sheep & Kool
        moSchaap.Draw(spriteBatch)
        moKool.Draw(spriteBatch)

        ' Draw Enemies
        For Each enemy As Fox In moEnemies
            ' Foxes marked Verwijderen stay in the list but are no longer drawn.
            If Not enemy.Verwijderen Then
                enemy.Draw(spriteBatch)
            End If
        Next

        ' Pauze overlay, word bovenaan de laag zichtbaar. Knoppen worden mee getekent.
        If mbPauze Then
            ' The Resume and Exit rectangles here match the touch areas checked in
            ' ControleerInput.
            spriteBatch.Draw(mtEmptyTextures, Vector2.Zero, Color.White)
            spriteBatch.Draw(mtResume, New Rectangle(160, 550, 160, 60), Color.White)
            spriteBatch.Draw(mtExit, New Rectangle(160, 620, 160, 60), Color.White)
            spriteBatch.DrawString(mfHighTowerBig, "Pause", New Vector2(160, 215), Color.White)
        End If

        ' Game over state => Draw the game over state (back button overriden)

        If mbGameOver Then
            ' Game over shows only Exit; ControleerInput ignores the Resume area in this state.
            spriteBatch.Draw(mtEmptyTextures, Vector2.Zero, Color.White)
            spriteBatch.Draw(mtExit, New Rectangle(160, 620, 160, 60), Color.White)
            spriteBatch.DrawString(mfHighTowerBig, "Game Over", New Vector2(70, 215), Color.White)
        End If

        spriteBatch.End()
        ' Draw banner ad
        If mbDuplex Then
            ' AdDuplex draws at the top-left corner of the menu's ad rectangle, after the game's
            ' batch has ended.
            adDuplex.Draw(spriteBatch, New Vector2(moMenu.AdRectangle.Left, moMenu.AdRectangle.Top))
        Else
            AdGameComponent.Current.Draw(gameTime)
        End If

        MyBase.Draw(gameTime)
    End Sub

    ''' <summary>
    ''' A successful refresh switches Draw back to the ad control's banner.
    ''' </summary>
    Private Sub moAdGraphic_AdRefreshed(sender As Object, e As EventArgs)
        mbDuplex = False
    End Sub

    ''' <summary>
    ''' Any ad error switches Draw to the AdDuplex banner.
    ''' </summary>
    Private Sub moAdGraphic_ErrorOccurred(sender As Object, e As AdErrorEventArgs)
        mbDuplex = True
    End Sub

    ' ================================================= Controle ================================================= 
    Private Sub ControleerInput(gameTime As GameTime)

        If moMenu.Active Then
            moMenu.CheckInputPlayer()
        End If

        ' Read once per frame; the same snapshot drives both the overlay buttons and the arrows.
        Dim tcCollection = TouchPanel.GetState

        ' Reset van de velden voor erin te kunnen zetten 
        moLeft.Active = False
        moUp.Active = False
        moRight.Active = False
        moDown.Active = False

        moSchaap.SetDirectionsFalse()

        ' Wanneer de game op pauze staat of gedaan is, wordt er gecheckt voor de 'resume' of 'exit' button.
        If mbPauze Or mbGameOver Then
            ' Every touch is checked against the two overlay buttons, which span X 160–320.
            For Each z As TouchLocation In tcCollection
                If z.Position.X > 160 And z.Position.X < 320 Then
                    If z.Position.Y > 550 And z.Position.Y < 610 Then
                        ' In the game-over state the Resume area does nothing and the loop stops.
                        If Not mbPauze Then
                            Exit For
                        End If

                        Thread.Sleep(100)
                        mbPauze = False
                        Exit For
                    End If
                End If

                ' Touching Exit only activates the menu; unlike the Back button below, it does not
                ' call ResetGame.
                If z.Position.X > 160 And z.Position.X < 320 Then
                    If z.Position.Y > 620 And z.Position.Y < 680 Then
                        Thread.Sleep(100)
                        moMenu.Active = True
                    End If
                End If
            Next
            ' Back while paused or after game over returns to the menu with a fresh game.
            If GamePad.GetState(PlayerIndex.One).Buttons.Back = ButtonState.Pressed And (mbPauze Or mbGameOver) Then
                Thread.Sleep(100)
                moMenu.Active = True
                ResetGame()
            End If
        End If

        'Tijdens de normale spel state kunnen atomatisch meerdere touches worden aangeregistreerd. In dergelijke gevallen wordt de hoek van de gedeclareerde 
        'Arrows als richting gebruikt.
        If tcCollection.Count = 1 Then
            Dim tlPosition As Vector2 = tcCollection(0).Position
            ' Comparisons are strict, so a touch at exactly X 120, 240 or 360, or at Y 730,
            ' selects nothing.
            If tlPosition.Y > 730 Then
                If tlPosition.X > 0 And tlPosition.X < 120 Then
                    moLeft.Active = True
                    moSchaap.Left = True
                    moSchaap.KijktNaarRechts = False
                    ' Left and right share the horizontal texture; KijktNaarRechts tells the sheep
                    ' which way it faces.
                    moSchaap.Animation.Texture = mtSchaapHorizontaal
                End If

                If tlPosition.X > 360 And tlPosition.X < 480 Then
                    moRight.Active = True
                    moSchaap.Right = True
                    moSchaap.KijktNaarRechts = True
                    moSchaap.Animation.Texture = mtSchaapHorizontaal
                End If

                If tlPosition.X > 120 And tlPosition.X < 240 Then
                    moUp.Active = True
                    moSchaap.Up = True
                    moSchaap.Animation.Texture = mtSchaapUp
                End If

                If tlPosition.X > 240 And tlPosition.X < 360 Then
                    moDown.Active = True
                    moSchaap.Down = True
                    moSchaap.Animation.Texture = mtSchaapDown
                End If
            End If
        End If
    End Sub

    Private Sub ControleerSchaapInRuimte()

        ' The position is copied, clamped and written back once at the end.
        Dim schaapPosition As Vector2 = moSchaap.Position

        ' Steps of 1 keep any fraction: X = -3.5 moves through -2.5, -1.5 and -0.5 to end at 0.5.
        While schaapPosition.X < mrRuimte.X
            schaapPosition.X = schaapPosition.X + 1
        End While

        ' mrRuimte.X is 0, so Width is also the right edge; with a frame width of 60, X is capped
        ' at 420.
        While schaapPosition.X > mrRuimte.Width - moSchaap.Animation.FrameWidth
            schaapPosition.X = schaapPosition.X - 1
        End While


        While schaapPosition.Y < mrRuimte.Y
            schaapPosition.Y = schaapPosition.Y + 1
        End While

        ' Bottom limit is 80 + 620 = 700 minus the frame height, so the sheep never overlaps the
        ' HUD row.
        While schaapPosition.Y > mrRuimte.Y + mrRuimte.Height - moSchaap.Animation.FrameHeight
            schaapPosition.Y = schaapPosition.Y - 1
        End While

        moSchaap.Position = schaapPosition

    End Sub

    ' ---------------------------------------------------------- Kool Functies ----------------------------------------------

    Private Sub InitialiseerKool()
        ' Random.Next excludes its upper bound, so X falls in 45–367 and Y in 80–587.
        Dim positie As New Vector2(moRandomGenerator.Next(45, 368), moRandomGenerator.Next(80, 588))
        moKool = New Kool(positie, mtKool)
    End Sub

    Private Sub ControleerHitTestSchaapKool(gametime As GameTime)

        ' Guards the case where the Kool is missing; after LoadContent one always exists.
        If moKool Is Nothing Then
            Exit Sub
        End If

        ' Passes this frame's elapsed time to the Kool before the collision test.
        moKool.Secondes = gametime.ElapsedGameTime

        ' On contact the Kool's Points are added to the score and a new Kool is placed at a fresh
        ' random spot.
        If moSchaap.Animation.destinationRect.Intersects(moKool.Animation.destinationRect) Then
            moSchaap.Score += moKool.Points
            moKool = Nothing
            InitialiseerKool()
        End If
    End Sub

    ' ---------------------------------------------------------- Schaap Functies ----------------------------------------------
    Private Sub UpdateLevelStats()
        ' Intervals shrink as the level rises, from 1.5, 5.5 and 14 s at level 1 to 0.25, 1 and 2
        ' s; Case Else covers every level above 10 and any level below 1.
        Select Case moSchaap.Level
            Case 1
                moSpawnObject.Update(TimeSpan.FromSeconds(1.5), TimeSpan.FromSeconds(5.5), TimeSpan.FromSeconds(14))
            Case 2
                moSpawnObject.Update(TimeSpan.FromSeconds(2), TimeSpan.FromSeconds(5), TimeSpan.FromSeconds(13))
            Case 3
                moSpawnObject.Update(TimeSpan.FromSeconds(1.75), TimeSpan.FromSeconds(4.5), TimeSpan.FromSeconds(12))
            Case 4
                moSpawnObject.Update(TimeSpan.FromSeconds(1.5), TimeSpan.FromSeconds(3.5), TimeSpan.FromSeconds(7))
            Case 5
                moSpawnObject.Update(TimeSpan.FromSeconds(1.25), TimeSpan.FromSeconds(3), TimeSpan.FromSeconds(6))
            Case 6
                moSpawnObject.Update(TimeSpan.FromSeconds(1), TimeSpan.FromSeconds(2.5), TimeSpan.FromSeconds(5))
            Case 7
                moSpawnObject.Update(TimeSpan.FromSeconds(1), TimeSpan.FromSeconds(2.25), TimeSpan.FromSeconds(4))
            Case 8
                moSpawnObject.Update(TimeSpan.FromSeconds(0.7), TimeSpan.FromSeconds(2), TimeSpan.FromSeconds(3.5))
            Case 9
                moSpawnObject.Update(TimeSpan.FromSeconds(0.6), TimeSpan.FromSeconds(1.75), TimeSpan.FromSeconds(3))
            Case 10
                moSpawnObject.Update(TimeSpan.FromSeconds(0.5), TimeSpan.FromSeconds(1.5), TimeSpan.FromSeconds(2.75))
            Case Else
                moSpawnObject.Update(TimeSpan.FromSeconds(0.25), TimeSpan.FromSeconds(1), TimeSpan.FromSeconds(2))
        End Select

    End Sub

    ''' <summary>
    ''' Each type keeps its own timer: when the time since its last spawn exceeds its interval, one
    ''' fox spawns at speed 7, 4 or 2. TotalGameTime keeps advancing during pause and menu, so an
    ''' elapsed interval spawns on the first frame afterwards.
    ''' </summary>
    Public Sub UpdateEnemiesSpawn(gameTime As GameTime)
        If gameTime.TotalGameTime - moSpawnObject.PreviousStrongSpawnTime > moSpawnObject.StrongSpawnTime Then
            PlaatsVijand(Type.STRONG, 7)
            moSpawnObject.PreviousStrongSpawnTime = gameTime.TotalGameTime
        End If

        If gameTime.TotalGameTime - moSpawnObject.PreviousMediumSpawnTime > moSpawnObject.MediumSpawnTime Then
            PlaatsVijand(Type.MEDIUM, 4)
            moSpawnObject.PreviousMediumSpawnTime = gameTime.TotalGameTime
        End If

        If gameTime.TotalGameTime - moSpawnObject.PreviousEasySpawnTime > moSpawnObject.EasySpawnTime Then
            PlaatsVijand(Type.EASY, 2)
            moSpawnObject.PreviousEasySpawnTime = gameTime.TotalGameTime
        End If
    End Sub

    Private Sub UpdateEnemiesMovement(gameTime As GameTime)
        ' Only foxes not yet marked are moved; marked foxes stay in the list until ResetGame
        ' replaces it.
        For t As Integer = 0 To moEnemies.Count - 1
            If Not moEnemies(t).Verwijderen Then
                moEnemies(t).Update(gameTime)
            Else
                ' These level-1 values last only until UpdateLevelStats runs later in the same
                ' Update call.
                moSpawnObject.Update(TimeSpan.FromSeconds(1.5), TimeSpan.FromSeconds(5.5), TimeSpan.FromSeconds(14))
            End If
        Next

        ' A fox whose rectangle no longer overlaps the field at all is marked for removal.
        For z As Integer = 0 To moEnemies.Count - 1
            Dim enemy As Fox = moEnemies(z)
            If Not enemy.Animation.destinationRect.Intersects(mrRuimte) Then
                enemy.Verwijderen = True
            End If
        Next
    End Sub

    Private Sub ControleerHitTestWolven(gameTime As GameTime)
        ' Exit For means at most one life is lost per frame; the two-second invulnerability then
        ' blocks further hits.
        For Each item As Fox In moEnemies
            If item.Animation.destinationRect.Intersects(moSchaap.Animation.destinationRect) And Not moSchaap.Invulnerable Then
                moSchaap.Life -= 1
                moSchaap.Invulnerable = True
                moSchaap.InvulnerableTime = New TimeSpan(0, 0, 0, 2)
                Exit For
            End If
        Next

        ' Only an exact zero ends the game.
        If moSchaap.Life = 0 Then
            mbGameOver = True
        End If
    End Sub

    ' ---------------------------------------------------------- Click Events ----------------------------------------------

    Private Sub pijlenTekenen(spriteBatch As SpriteBatch)
        ' Color.White leaves the texture unchanged, while Color.Black tints it fully dark to show
        ' an inactive arrow.
        spriteBatch.Draw(moDown.Texture, moDown.Rect, If(moDown.Active, Color.White, Color.Black))
        spriteBatch.Draw(moUp.Texture, moUp.Rect, If(moUp.Active, Color.White, Color.Black))
        spriteBatch.Draw(moRight.Texture, moRight.Rect, If(moRight.Active, Color.White, Color.Black))
        spriteBatch.Draw(moLeft.Texture, moLeft.Rect, If(moLeft.Active, Color.White, Color.Black))
    End Sub

    ''' <summary>
    ''' Called after a high-score submission and from Back in the pause or game-over state.
    ''' </summary>
    Public Sub ResetGame()
        ' Schaap attributen terug naar initial state wanneer potentieel gevallen een nieuwe game wou starten. '
        Me.moSchaap = New Sheep
        ' Same start position and arguments as in LoadContent.
        moSchaap.Initialize(New Vector2(graphics.PreferredBackBufferWidth / 2, 310), mtSchaapDown, 7)

        ' Remove alle vijanden '
        Me.moEnemies = New List(Of Fox)

        ' Basis GameStates terug instellen '
        mbGameOver = False
        mbPauze = False
        mbHighscore = False

        'reload Highscores voor het geval dat er een nieuwe highscore werd gemaakt. 
        moHighscores = Highscore.GetAllHighScores()

        ' The previous spawn times are not reset, and these intervals hold only until
        ' UpdateLevelStats runs on the next unpaused frame.
        moSpawnObject.Update(TimeSpan.FromSeconds(0.5), TimeSpan.FromSeconds(5.5), TimeSpan.FromSeconds(14))
    End Sub

    Private Sub CheckForHighScore()
        ' A score must strictly beat the entry GetLaatsteHighScore returns; an equal score does
        ' not qualify.
        If (Highscore.GetLaatsteHighScore(moHighscores).Score < moSchaap.Score) Then
            mbHighscore = True
        End If
    End Sub

    Private Sub SubmitHighscore(name As String)
        Try
            ' Or evaluates both sides, so a Nothing name fails inside Equals; that exception
            ' reaches the same Catch.
            If name Is Nothing Or name.Equals("") Then
                Throw New Exception
            End If

            ' Text niet te veel tekens doen overlopen van schermbreedte
            If name.Length > 15 Then
                name = name.Substring(0, 15)
            End If

            ' SAFE HIGHSCORE => vervang alle tekens die niet in het lettertype bevat zitten door een sterretje
            ' Moest een breekteken een verandering in de richting van de for each veroorzaken, kan een ongewenste throw ontstaan. 
            ' Andere throw kan worden veroorzaakt door het verkeerd instellen van de *.spirtefont tijdens het bakken van de font
            For Each c In name
                If Not CheckIfCharInFont(name, c) Then
                    ' Nieuwe string is gemaakt, reassignment moet gebeuren.
                    name = name.Replace(c, "*"c)
                End If
            Next

            If Not name.Equals("") Then
                ' Removing the final entry before adding the new one keeps the list length
                ' constant.
                moHighscores.RemoveAt(moHighscores.Count - 1)
                moHighscores.Add(New Highscore(moSchaap.Score, name))
            End If

            ' Sorting uses Highscore's own comparison, then the menu receives the sorted list.
            moHighscores.Sort()
            moMenu.Highscores = moHighscores

            ' A failure while writing lands in the Catch below, just like a missing name.
            Highscore.SchrijfAlleHighscoresWeg(moHighscores)
        Catch ex As Exception
            ' Any exception shows a warning box with a single "Ok" button; the list may already be
            ' changed in memory.
            Dim items As New List(Of String)
            items.Add("Ok")
            Guide.BeginShowMessageBox("Something went wrong", "It seems like your highscore couldn't be added. Maybe you forgot to typ a name " & vbNewLine & _
                                      "or maybe your Windows Phone doesn't allow this app to write files.", items, 0, Microsoft.Xna.Framework.GamerServices.MessageBoxIcon.Warning, Nothing, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' A linear scan of the characters baked into the Segoe font; it returns False for any
    ''' character the font does not contain.
    ''' </summary>
    Private Function CheckIfCharInFont(name As String, ch As Char) As Boolean
        For Each c In mfSegoe.Characters
            If c.Equals(ch) Then
                Return True
            End If
        Next

        Return False
    End Function
    ' ---------------------------------------------------------- Wolven  ----------------------------------------------
    Public Sub PlaatsVijand(vijandType As Type, speed As Integer)

        ' Next(0, 4) yields 0 to 3, converted to a Richting; the direction sets whether a vertical
        ' or horizontal texture is used and how it is flipped.
        Dim gekozenRichting As Richting = moRandomGenerator.Next(0, 4)
        Dim fx As Fox

        ' The fox type only picks the texture color: orange for easy, blue for medium, black
        ' otherwise.
        If vijandType = Type.EASY Then
            Select Case gekozenRichting
                Case Richting.BOVEN
                    fx = New Fox(gekozenRichting, mtOranjeVerticaal, speed, Type.EASY, SpriteEffects.None)
                Case Richting.LINKS
                    fx = New Fox(gekozenRichting, mtOranjeHorizontaal, speed, Type.EASY, SpriteEffects.FlipHorizontally)
                Case Richting.ONDER
                    fx = New Fox(gekozenRichting, mtOranjeVerticaal, speed, Type.EASY, SpriteEffects.FlipVertically)
                Case Richting.RECHTS
                    fx = New Fox(gekozenRichting, mtOranjeHorizontaal, speed, Type.EASY, SpriteEffects.None)
                Case Else
                    ' Case Else covers any of the values 0 to 3 that is not one of the four named
                    ' directions, and uses speed 2 there.
                    fx = New Fox(gekozenRichting, mtOranjeVerticaal, 2, Type.EASY, SpriteEffects.None)
            End Select
        ElseIf vijandType = Type.MEDIUM Then
            Select Case gekozenRichting
                Case Richting.BOVEN
                    fx = New Fox(gekozenRichting, mtBlauwVerticaal, speed, Type.EASY, SpriteEffects.None)
                Case Richting.LINKS
                    fx = New Fox(gekozenRichting, mtBlauwHorizontaal, speed, Type.EASY, SpriteEffects.FlipHorizontally)
                Case Richting.ONDER
                    fx = New Fox(gekozenRichting, mtBlauwVerticaal, speed, Type.EASY, SpriteEffects.FlipVertically)
                Case Richting.RECHTS
                    fx = New Fox(gekozenRichting, mtBlauwHorizontaal, speed, Type.EASY, SpriteEffects.None)
                Case Else
                    fx = New Fox(gekozenRichting, mtBlauwVerticaal, 2, Type.EASY, SpriteEffects.None)
            End Select
        Else
            Select Case gekozenRichting
                Case Richting.BOVEN
                    fx = New Fox(gekozenRichting, mtZwartVerticaal, speed, Type.EASY, SpriteEffects.None)
                Case Richting.LINKS
                    fx = New Fox(gekozenRichting, mtZwartHorizontaal, speed, Type.EASY, SpriteEffects.FlipHorizontally)
                Case Richting.ONDER
                    fx = New Fox(gekozenRichting, mtZwartVerticaal, speed, Type.EASY, SpriteEffects.FlipVertically)
                Case Richting.RECHTS
                    fx = New Fox(gekozenRichting, mtZwartHorizontaal, speed, Type.EASY, SpriteEffects.None)
                Case Else
                    fx = New Fox(gekozenRichting, mtZwartVerticaal, 2, Type.EASY, SpriteEffects.None)
            End Select
        End If

        ' Marked as active before the fox joins the list that the movement, collision and draw
        ' loops iterate.
        fx.Verwijderen = False
        moEnemies.Add(fx)

    End Sub

End Class
