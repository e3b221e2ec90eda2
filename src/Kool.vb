' A pickup whose point value counts down from 10 while it animates in place. Setting Secondes
' subtracts elapsed time rather than replacing it, and it updates Points as the remaining time
' drops. Update only advances the animation.
Imports Microsoft.Xna.Framework
Imports Microsoft.Xna.Framework.Graphics

Partial Class Kool
    Private mvPosition As Vector2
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
    Property Active As Boolean
    Private msSecondes As TimeSpan
    'Properties
    Property Secondes As TimeSpan
        Get
            Return msSecondes
        End Get
        Set(value As TimeSpan)
            ' The assigned value is elapsed time: from 10 s, setting 3 s leaves 7 s and Points 7;
            ' once the rounded seconds reach 0 or below, Points stays at 1.
            msSecondes = msSecondes - value
            If msSecondes < TimeSpan.FromSeconds(10) Then
                If CInt(msSecondes.TotalSeconds) > 0 Then
                    Points = msSecondes.TotalSeconds
                Else
                    Points = 1
                End If


            End If
        End Set
    End Property
    Property Points As Integer


    'Textuur properties
    Property Rechthoek As Rectangle
    Property Animation As Animation

    ''' <summary>
    ''' Frames are square and as high as the texture, as for Fox. The countdown starts at 10 seconds,
    ''' worth 10 points.
    ''' </summary>
    Public Sub New(ByVal position As Vector2, ByVal texture As Texture2D)
        ' Must precede the Position assignment, whose setter writes Animation.Position.
        Animation = New Animation
        Animation.Initialize(texture, position, texture.Height, texture.Height, texture.Width / texture.Height, 42, Color.White, True)
        Me.Position = position
        msSecondes = TimeSpan.FromSeconds(10)
        Points = 10
    End Sub

    'Methods 
    Public Sub Draw(ByVal spriteBatch As SpriteBatch)
        Animation.Draw(spriteBatch, SpriteEffects.None, Color.White)
    End Sub
    Public Sub Update(ByVal gameTime As GameTime)
        Animation.Update(gameTime)

    End Sub
End Class
