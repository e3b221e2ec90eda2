Imports Microsoft.Xna.Framework
Imports Microsoft.Xna.Framework.Graphics
Imports Xunit

''' <summary>
''' The game's jobs, in the game as the player runs it.
''' </summary>
Public Class JobTests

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
            For Each naam In {"moLeft", "moUp", "modown", "moRight"}
                Assert.NotNull(Veld(oGame, naam).Texture)
            Next
        End Using
    End Sub
End Class
