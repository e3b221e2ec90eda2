' The player's sheep, steered with momentum. Each Update adds 1 per held direction flag to Speed,
' then SnelheidsControle decays the axes that have no key held and clamps them to MaxSpeed, before
' Position moves by Speed. The direction setters also switch the frame count and looping, so
' Initialize must create Animation before any direction or Position is set. Draw flips the sprite
' by KijktNaarRechts and tints it red while Invulnerable.
Imports Microsoft.Xna.Framework
Imports Microsoft.Xna.Framework.Graphics

Partial Public Class Sheep
    'Een stite fields
    Private _Speed As Vector2
    Private _MaxSpeed As Integer

    'MOVE
    Private mvPosition As Vector2

    'Properties
    Property Speed As Vector2
        Get
            Return _Speed
        End Get
        Set(value As Vector2)
            _Speed = value
        End Set
    End Property

    Property MaxSpeed As Integer
        Get
            Return _MaxSpeed
        End Get
        Set(value As Integer)
            _MaxSpeed = value
        End Set
    End Property


    Public Property Position As Vector2
        Get
            Return mvPosition
        End Get
        Set(value As Vector2)
            ' The animation draws where its owner stands.
            mvPosition = value
            Animation.Position = value
        End Set
    End Property

    'life
    Public Property Life As Integer

    'Animation
    Property Animation As Animation
    'Level
    Property Level As Integer

    'Invunareble properties
    Property Invulnerable As Boolean
    Property InvulnerableTime As TimeSpan

    ''' <summary>
    ''' This only clears the flag; nothing in this class sets Invulnerable to True.
    ''' </summary>
    Public Sub SubtractInvulnerableTime(ByVal gameTime As GameTime)
        InvulnerableTime -= gameTime.ElapsedGameTime
        If InvulnerableTime <= TimeSpan.Zero Then
            Invulnerable = False
        End If
    End Sub

    'Boolean die aangeven of een schaap in een bepaalde richting moet gaan
    Dim mbLeft As Boolean
    Public Property Left As Boolean
        Get
            Return mbLeft
        End Get
        Set(value As Boolean)
            ' Releasing any direction stops looping, even while another is held. The last setter
            ' called decides frameCount: 6 for left and right, 5 for up, 3 for down.
            mbLeft = value
            Me.Animation.Looping = value
            Me.Animation.frameCount = 6
        End Set
    End Property


    Dim mbRight As Boolean
    Public Property Right As Boolean
        Get
            Return mbRight
        End Get
        Set(value As Boolean)
            mbRight = value
            Me.Animation.Looping = value
            Me.Animation.frameCount = 6
        End Set
    End Property
    Dim mbUp As Boolean
    Public Property Up As Boolean
        Get
            Return mbUp
        End Get
        Set(value As Boolean)
            mbUp = value
            Me.Animation.Looping = value
            Me.Animation.frameCount = 5
        End Set
    End Property
    Dim mbDown As Boolean
    Public Property Down As Boolean
        Get
            Return mbDown
        End Get
        Set(value As Boolean)
            mbDown = value
            Me.Animation.Looping = value
            Me.Animation.frameCount = 3
        End Set
    End Property

    Dim miScore As Integer

    Property Score As Integer
        Get
            Return miScore
        End Get
        Set(value As Integer)
            ' Gives one level per full 50 points above 50: a score of 50 is level 1, 51 to 100 is
            ' level 2, and 101 is level 3.
            miScore = value
            Level = 1
            While value > 50
                value -= 50
                Level += 1

            End While
        End Set
    End Property

    ''' <summary>
    ''' Chooses the horizontal flip in Draw; this class never sets it.
    ''' </summary>
    Property KijktNaarRechts As Boolean

    ''' <summary>
    ''' Animation is not created here, so Initialize must run before the sheep is used.
    ''' </summary>
    Public Sub New()
        'intiliaze
        Life = 3
        Level = 1
        'Score instellen
        Score = 0



    End Sub

    Public Sub Initialize(ByVal position As Vector2, ByVal texture As Texture2D, ByVal maxSpeed As Integer)
        Animation = New Animation
        ' The animation has 50 by 60 frames, 3 of them, at 24 ms each, and it starts frozen until
        ' a direction setter turns looping on.
        Animation.Initialize(texture, position, 50, 60, 3, 24, Color.White, False)
        Me.Position = position
        Me.MaxSpeed = maxSpeed

        InvulnerableTime = TimeSpan.Zero
    End Sub

    Public Sub Update(ByVal gameTime As GameTime)
        If Invulnerable Then
            SubtractInvulnerableTime(gameTime)
        End If
        ' Starts from last update's speed, so holding Right from rest with MaxSpeed 5 gives 1, 2,
        ' 3, 4, 5, 5.
        Dim velocity As Vector2 = Speed
        If Right Then
            velocity.X += 1
        End If
        If Left Then
            velocity.X -= 1
        End If
        If Up Then
            velocity.Y -= 1
        End If
        If Down Then
            velocity.Y += 1
        End If
        velocity = SnelheidsControle(velocity)
        Speed = velocity
        ' Movement is per update, not scaled by elapsed time.
        Position = Position + Speed
        Animation.Update(gameTime)
    End Sub

    Public Sub Draw(ByVal spriteBatch As SpriteBatch)
        If KijktNaarRechts Then
            If (Invulnerable) Then

                ' A semi-transparent red tint marks invulnerability.
                Animation.Draw(spriteBatch, SpriteEffects.FlipHorizontally, New Color(255, 0, 0, 200))


            Else
                Animation.Draw(spriteBatch, SpriteEffects.FlipHorizontally, Color.White)

            End If
        Else
            If (Invulnerable) Then

                Animation.Draw(spriteBatch, SpriteEffects.None, New Color(255, 0, 0, 200))

            Else
                Animation.Draw(spriteBatch, SpriteEffects.None, Color.White)

            End If
        End If
    End Sub

    ''' <summary>
    ''' An axis only slows down, by 1 per update, when neither of its keys is held. Holding both
    ''' Left and Right keeps X unchanged.
    ''' </summary>
    Private Function SnelheidsControle(ByVal speed As Vector2) As Vector2
        'Controleer of de speed stadig moet afnemen als de user niks aan het doen is or de richting om naar een andere richting te draaien, hierdoor haalt de speler een hogere snelheid in die richting
        'Controle bij horizintale beweging
        If Not Left And Not Right Then
            If speed.X = 0 Then
                speed.X = 0
            ElseIf speed.X > 0 Then
                speed.X -= 1
            ElseIf speed.X < 0 Then
                speed.X += 1
            End If
        End If

        'Controle bij verticale beweging
        If Not Up And Not Down Then
            If speed.Y = 0 Then
                speed.Y = 0
            ElseIf speed.Y > 0 Then
                speed.Y -= 1
            ElseIf speed.Y < 0 Then
                speed.Y += 1
            End If
        End If

        'Controlweer de Max speed
        If speed.Y > MaxSpeed Then
            speed.Y = MaxSpeed
        End If

        If speed.X > MaxSpeed Then
            speed.X = MaxSpeed
        End If

        If speed.X < -MaxSpeed Then
            speed.X = -MaxSpeed
        End If

        If speed.Y < -MaxSpeed Then
            speed.Y = -MaxSpeed
        End If


        Return speed
    End Function

    ''' <summary>
    ''' Left is set last, so the animation is left with a frameCount of 6.
    ''' </summary>
    Public Sub SetDirectionsFalse()
        Me.Up = False
        Me.Down = False
        Me.Right = False
        Me.Left = False

        Me.Animation.Looping = False
    End Sub
End Class
