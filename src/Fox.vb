' Spawns an enemy just outside one edge of the shared rectangle ruimte and moves it straight
' across at MaxSpeed pixels per update. The constructor picks the edge, then sets up a looping
' Animation of square frames. Each Update shifts Position, whose setter keeps Animation.Position
' in step, then advances the frame. ruimte must be assigned before any Fox is built.
Imports Microsoft.Xna.Framework
Imports Microsoft.Xna.Framework.Graphics
Partial Public Class Fox
    Public Shared ruimte As Rectangle
    Private moRandomGenerator As New Random
    Property MaxSpeed As Integer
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

    Property Richting As Richting
    Property Type As Type
    Property Verwijderen As Boolean
    ''' <summary>
    ''' Created with the instance, so the Position setter can write to it before
    ''' Animation.Initialize runs.
    ''' </summary>
    Property Animation As New Animation
    Property SpriteEffect As SpriteEffects
    Property SpriteHeight As Integer

    ''' <summary>
    ''' richting picks the spawn edge: 0 left, 1 right, 2 top, 3 bottom. Any other value leaves the
    ''' position at (0, 0). The same number is stored as Richting, so the two must line up.
    ''' </summary>
    Public Sub New(ByVal richting As Integer, ByVal texture As Texture2D, ByVal maxSpeed As Integer, ByVal type As Type, ByVal spriteEffect As SpriteEffects)
        ' Must come first: the edge functions below read SpriteHeight to place the sprite
        ' off-screen.
        SpriteHeight = texture.Height
        Me.SpriteEffect = spriteEffect

        Select Case richting
            Case 0
                Me.Position = Links()
            Case 1
                Me.Position = Rechts()
            Case 2
                Me.Position = Boven()
            Case 3
                Me.Position = Onder()
        End Select


        ' Width / Height is a floating division narrowed to Integer, so a 300 by 50 sheet gives 6
        ' frames of 50 by 50, each shown for 42 ms.
        Animation.Initialize(texture, Me.Position, texture.Height, texture.Height, texture.Width / texture.Height, 42, Color.White, True)
        Me.Richting = richting
        Me.MaxSpeed = maxSpeed
        Me.Type = type
    End Sub

    Private Function Links() As Vector2
        Dim toReturn As New Vector2
        ' Frames are drawn centred, so with a 50-high sprite and ruimte.X of 0 the centre is -25
        ' and the frame spans -50 to 0.
        toReturn.X = CInt(ruimte.X - SpriteHeight / 2)
        toReturn.Y = moRandomGenerator.Next(ruimte.Y, ruimte.Y + ruimte.Height - SpriteHeight)
        Return toReturn
    End Function
    Private Function Rechts() As Vector2
        Dim toReturn As New Vector2
        ' Measured from ruimte.Width, so a width of 800 and a 50-high sprite put the centre at
        ' 825.
        toReturn.X = CInt(ruimte.Width + SpriteHeight / 2)
        toReturn.Y = moRandomGenerator.Next(ruimte.Y, ruimte.Y + ruimte.Height - SpriteHeight)
        Return toReturn
    End Function
    Private Function Boven() As Vector2
        Dim toReturn As New Vector2
        toReturn.X = moRandomGenerator.Next(ruimte.X, ruimte.X + ruimte.Width - SpriteHeight)
        toReturn.Y = CInt(ruimte.Y - SpriteHeight / 2)
        Return toReturn
    End Function
    Private Function Onder() As Vector2
        Dim toReturn As New Vector2
        toReturn.X = moRandomGenerator.Next(ruimte.X, ruimte.X + ruimte.Width - SpriteHeight)
        toReturn.Y = CInt(ruimte.Y + ruimte.Height + SpriteHeight / 2)
        Return toReturn
    End Function


    ''' <summary>
    ''' A fox from the left edge gains X each call, moving away from its spawn edge; the step is per
    ''' call, not scaled by elapsed time.
    ''' </summary>
    Public Sub Update(ByVal gameTime As GameTime)
        Dim position As Vector2 = Me.Position
        Select Case Richting
            Case Richting.LINKS
                position.X += MaxSpeed
            Case Richting.RECHTS
                position.X -= MaxSpeed
            Case Richting.BOVEN
                position.Y += MaxSpeed
            Case Richting.ONDER
                position.Y -= MaxSpeed

        End Select
        Me.Position = position
        Animation.Update(gameTime)

    End Sub

    Public Sub Draw(ByVal spriteBatch As SpriteBatch)
        Animation.Draw(spriteBatch, SpriteEffect, Color.White)
    End Sub
End Class
