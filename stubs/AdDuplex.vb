' Stand-in for the AdDuplex banner SDK (AdDuplex.Xna) of the phone, an ad service that a desktop
' does not have. It loads, updates and draws nothing.
Imports Microsoft.Xna.Framework
Imports Microsoft.Xna.Framework.Graphics

Namespace Global.AdDuplex.Xna
    Public Class AdManager
        Public Sub New(ByVal game As Game, ByVal appId As String)
        End Sub

        Public Sub LoadContent()
        End Sub

        Public Sub Update(ByVal gameTime As GameTime)
        End Sub

        Public Sub Draw(ByVal spriteBatch As SpriteBatch, ByVal position As Vector2)
        End Sub
    End Class
End Namespace
