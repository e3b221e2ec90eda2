' Draws the game's main menu, a how-to-play screen and a highscore list, and turns single touches
' into menu actions. Update calls CheckInputPlayer on every frame. CheckInputPlayer reads the
' gamepad Back button and the touch panel, then passes a small box around the finger to
' HoofdMenuButtons. HoofdMenuButtons sets the mbHowToPlay, mbHighscores and mbBack flags that Draw
' reads to decide what to render. Content must be set and LoadContent called before Draw runs.
Imports Microsoft.Xna.Framework
Imports Microsoft.Xna.Framework.Graphics
Imports Microsoft.Xna.Framework.Content
Imports Microsoft.Xna.Framework.Input.Touch
Imports Microsoft.Xna.Framework.Input
Imports Microsoft.Advertising.Mobile.Xna


Public Class Menu


#Region "Properties"
    Private AdUserId As String


    Private ReadOnly AdId As String

    Public moAdGraphic As DrawableAd

    Private _Content As ContentManager
    Public Property Content() As ContentManager
        Get
            Return _Content
        End Get
        Set(ByVal value As ContentManager)
            _Content = value
        End Set
    End Property


    Dim mtMenuBg, mtPlay, mtHowToPlay, mtHighscores, mtHighscoresBG, mtBack As Texture2D
    Public mbActive As Boolean

    Private _Highscores As List(Of Highscore)
    Property Highscores() As List(Of Highscore)
        Get
            Return _Highscores
        End Get
        Set(ByVal value As List(Of Highscore))
            _Highscores = value
        End Set
    End Property

    Dim moRectMenuAct, moRectMenuNietAct, _AdRectangle, mrRuimte As Rectangle
    ''' <summary>
    ''' Setting Active also moves the ad: True selects moRectMenuAct and False selects
    ''' moRectMenuNietAct, and the AdDuplex ad is drawn at that rectangle's top-left corner.
    ''' </summary>
    Property Active() As Boolean
        Get
            Return mbActive
        End Get
        Set(ByVal value As Boolean)
            mbActive = value
            If value Then
                AdRectangle = moRectMenuAct
            Else
                AdRectangle = moRectMenuNietAct
            End If
        End Set
    End Property


    Property AdRectangle() As Rectangle
        Get
            Return _AdRectangle
        End Get
        Set(ByVal value As Rectangle)
            _AdRectangle = value
        End Set
    End Property

    ''' <summary>
    ''' mbHowToPlay and mbHighscores pick a sub-screen, and mbBack shows the back button while one
    ''' is open; all start False, so the main buttons show first.
    ''' </summary>
    Dim mbHowToPlay, mbHighscores, mbBack As Boolean

#End Region

    Sub SluitSpelAf()

    End Sub

#Region "Initialize"

    ''' <summary>
    ''' Each call loads a texture asset by its path under the Overige folder, using whatever
    ''' ContentManager Content holds at that moment.
    ''' </summary>
    Sub LoadContent()

        mtMenuBg = Content.Load(Of Texture2D)("Overige\menu-bg")
        'Buttons
        mtHighscores = Content.Load(Of Texture2D)("Overige\highscores")
        mtHowToPlay = Content.Load(Of Texture2D)("Overige\howtoplay")
        mtPlay = Content.Load(Of Texture2D)("Overige\play")

        'Overige
        mtHighscoresBG = Content.Load(Of Texture2D)("Overige\bg-highscores")
        mtBack = Content.Load(Of Texture2D)("Overige\back")
    End Sub

#End Region

#Region "Update"

    Sub Update(ByVal gameTime As GameTime)

        CheckInputPlayer()
    End Sub

#End Region
#Region "Draw"

    Public Sub Draw(ByVal gameTime As GameTime, ByVal spriteBatch As SpriteBatch, ByVal fontNormaal As SpriteFont, ByVal fontBig As SpriteFont, ByVal fontMedium As SpriteFont, ByVal fontHighscore As SpriteFont)

        spriteBatch.Begin()

        spriteBatch.Draw(mtMenuBg, Vector2.Zero, Color.White)

        ' The main buttons only appear when no sub-screen is open, and their rectangles must stay
        ' equal to the hit boxes tested in HoofdMenuButtons.
        If mbHighscores = False And mbHowToPlay = False Then
            spriteBatch.Draw(mtPlay, New Rectangle(115, 200, 250, 80), Color.White)
            spriteBatch.Draw(mtHowToPlay, New Rectangle(115, 310, 250, 80), Color.White)
            spriteBatch.Draw(mtHighscores, New Rectangle(115, 420, 250, 80), Color.White)
        End If


        'Draw Highscores
        If mbHighscores Then

            spriteBatch.Draw(mtHighscoresBG, New Vector2(75, 185), Color.White)
            spriteBatch.DrawString(fontBig, "Highscores", New Vector2(85, 180), New Color(255, 242, 255))


            Dim i As Integer


            ' Rows are 30 pixels apart starting at y 260, so i = 3 draws at y 350, with the name
            ' at x 105 and the score at x 325.
            For i = 0 To Highscores.Count - 1
                ' Any exception while drawing the name is caught and ignored, so that row's score
                ' is still drawn.
                Try
                    spriteBatch.DrawString(fontHighscore, Highscores(i).Name, New Vector2(105, 260 + (30 * i)), New Color(255, 242, 255))
                Catch ex As Exception

                End Try

                spriteBatch.DrawString(fontHighscore, Highscores(i).Score.ToString, New Vector2(325, 260 + (30 * i)), New Color(255, 242, 255))

            Next


        End If

        If mbHowToPlay Then

            spriteBatch.Draw(mtHighscoresBG, New Vector2(75, 185), Color.White)
            spriteBatch.DrawString(fontMedium, "How to play", New Vector2(110, 180), New Color(255, 242, 255))

            Dim sText As String


            ' One string broken with vbNewLine; the row height comes from fontNormaal's line
            ' spacing.
            sText = "- Press the arrows to" + vbNewLine + " move the sheep." + vbNewLine + "- Eat the cabbage" + vbNewLine + " to score points." + vbNewLine + "- Avoid the foxes from" + vbNewLine + "hitting you" + vbNewLine + "- Score more points by getting" + vbNewLine + " faster to the cabbage." + vbNewLine + "- Inspired by the riddle of" + vbNewLine + " the man with a sheep, a dog" + vbNewLine + " and a cabbage who had to" + vbNewLine + " cross a river"
            spriteBatch.DrawString(fontNormaal, sText, New Vector2(85, 240), New Color(255, 242, 255))

        End If


        If mbBack Then
            spriteBatch.Draw(mtBack, New Rectangle(175, 600, 130, 50), Color.White)
        End If


        ' The menu batch is closed before the ad is drawn; Game.instance.mbDuplex chooses between
        ' the AdDuplex ad and the Microsoft ad component.
        spriteBatch.End()
        If Game.instance.mbDuplex Then
            Game.instance.adDuplex.Draw(spriteBatch, New Vector2(AdRectangle.Left, AdRectangle.Top))
        Else
            Microsoft.Advertising.Mobile.Xna.AdGameComponent.Current.Draw(gameTime)

        End If
    End Sub

#End Region

#Region "Input"


    Public Sub CheckInputPlayer()

        ' The hardware Back button exits the game from any menu screen.
        If GamePad.GetState(PlayerIndex.One).Buttons.Back = ButtonState.Pressed Then
            Game.instance.Exit()
        End If

        Dim touchCollection As TouchCollection = TouchPanel.GetState()
        ' Only a single touch is handled; none or several are ignored, and the 5 by 5 box at the
        ' touch point is the hit box.
        If touchCollection.Count = 1 Then
            Dim rVinger As Rectangle = New Rectangle(CInt(touchCollection(0).Position.X), CInt(touchCollection(0).Position.Y), 5, 5)
            ' Input is skipped only while mbHighscores and mbHowToPlay are both True;
            ' HoofdMenuButtons makes its own per-button checks.
            If Not (mbHighscores And mbHowToPlay) Then
                HoofdMenuButtons(rVinger)
            End If
        End If

    End Sub


    Private Sub HoofdMenuButtons(ByVal punt As Rectangle)
        Dim rPlay As Rectangle = New Rectangle(115, 200, 250, 80)
        ' Play reacts only on the main screen; after a 100 ms sleep it deactivates the menu, which
        ' moves the ad, and starts a game through Game.instance.ResetGame.
        If punt.Intersects(rPlay) And Not (mbHighscores Or mbHowToPlay) Then
            System.Threading.Thread.Sleep(100)
            Active = False
            Game.instance.ResetGame()
        End If


        rPlay = New Rectangle(115, 310, 250, 80)
        ' How to play and Highscores need mbActive, and each is ignored while the other sub-screen
        ' is open.
        If punt.Intersects(rPlay) And Not mbHighscores And mbActive Then
            mbHowToPlay = True

            mbBack = True
        End If

        rPlay = New Rectangle(115, 420, 250, 80)
        If punt.Intersects(rPlay) And Not mbHowToPlay And mbActive Then
            mbHighscores = True


            mbBack = True
        End If

        ' Back closes both sub-screens and hides itself, which returns Draw to the main buttons;
        ' its rectangle matches the one drawn in Draw.
        If mbBack Then

            rPlay = New Rectangle(175, 600, 130, 50)
            If punt.Intersects(rPlay) Then
                System.Threading.Thread.Sleep(100)
                mbHighscores = False
                mbHowToPlay = False

                mbBack = False
            End If


        End If

    End Sub


#End Region

End Class
