Imports Microsoft.Xna.Framework
Imports Microsoft.Xna.Framework.Graphics
''' <summary>
''' Draws one frame of a horizontal sprite strip: sourceRect picks the part of Texture to show and
''' destinationRect is where it lands on screen.
''' </summary>
Public Class Animation

    ' The image representing the collection of images used for animation
    Property Texture As Texture2D
    Property FrameWidth As Integer
    Property FrameHeight As Integer
    Property Active As Boolean
    Property Looping As Boolean
    Property Position As Vector2
    'factor which speed up or down the animation
    Dim scale As Single

    'Amount of time which passed since last frame
    Dim elapsedTime As Integer

    'Time when the next frame must be drawn(milliseconds)
    Public frameTime As Integer

    'Ammount of frames which the animation holds
    Public frameCount As Integer

    'Indication of which frame is currently drawn
    Dim currentFrame As Integer

    'Color to display
    Dim color As Color

    'Area of texture which is used to draw frames
    Dim sourceRect As New Rectangle

    'Area of Screen where frames are drawn
    Public destinationRect As New Rectangle

    ''' <summary>
    ''' Stores the settings and restarts at frame 0 with no elapsed time, so reusing an instance
    ''' replays from the start. frameTime is in milliseconds per frame.
    ''' </summary>
    Public Sub Initialize(ByVal texture As Texture2D,
                 ByVal position As Vector2,
                 ByVal frameWidth As Integer,
                 ByVal frameHeight As Integer,
                 ByVal frameCount As Integer,
                 ByVal frameTime As Integer,
                 ByVal color As Color,
                 ByVal looping As Boolean)

        'Store the color
        Me.color = color

        'Store parameters
        Me.FrameWidth = frameWidth
        Me.FrameHeight = frameHeight
        Me.frameCount = frameCount
        Me.frameTime = frameTime
        Me.Looping = looping
        Me.Position = position
        Me.Texture = texture

        'Reset Defaults
        elapsedTime = 0
        currentFrame = 0
    End Sub

    ''' <summary>
    ''' Past frameTime the next frame is shown while Looping, wrapping to 0 at frameCount. The frame
    ''' lands centred on Position.
    ''' </summary>
    Public Sub Update(ByVal gameTime As GameTime)
        elapsedTime += CInt(gameTime.ElapsedGameTime.TotalMilliseconds)
        If elapsedTime > frameTime Then
            If Looping Then
                currentFrame += 1
            End If
            elapsedTime = 0
        End If
        ' frameCount changes when the sheep turns, so the wrap is checked on every update.
        If currentFrame >= frameCount Then
            currentFrame = 0
        End If

        sourceRect = New Rectangle(currentFrame * FrameWidth, 0, FrameWidth, FrameHeight)
        destinationRect = New Rectangle(CInt(Position.X - FrameWidth / 2), CInt(Position.Y - FrameHeight / 2), FrameWidth, FrameHeight)
    End Sub

    Sub Draw(ByVal spriteBatch As SpriteBatch)
        spriteBatch.Draw(Texture, destinationRect, sourceRect, color)

    End Sub

    ''' <summary>
    ''' Tints with kleur and flips with spriteEffect; rotation, origin and layer depth stay at zero.
    ''' Color.White draws the texture unchanged.
    ''' </summary>
    Sub Draw(ByVal spriteBatch As SpriteBatch, ByVal spriteEffect As SpriteEffects, ByVal kleur As Color)
        spriteBatch.Draw(Texture, destinationRect, sourceRect, kleur, 0.0F, Vector2.Zero, spriteEffect, 0.0F)


    End Sub
End Class
