' Stand-in for the phone's touch screen (Microsoft.Xna.Framework.Input.Touch.TouchPanel). MonoGame's
' DesktopGL platform feeds its own TouchPanel nothing, so on a desktop a held left mouse button is
' one finger on the screen. Compiled into the game, this type takes precedence over MonoGame's.
Imports Microsoft.Xna.Framework

Namespace Global.Microsoft.Xna.Framework.Input.Touch
    Public Class TouchPanel
        Public Shared Function GetState() As TouchCollection
            Dim muis As MouseState = Mouse.GetState()
            If muis.LeftButton = ButtonState.Released Then
                Return New TouchCollection(New TouchLocation() {})
            End If
            Return New TouchCollection(New TouchLocation() {New TouchLocation(1, TouchLocationState.Pressed, New Vector2(muis.X, muis.Y))})
        End Function
    End Class
End Namespace
