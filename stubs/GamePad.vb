' Stand-in for the phone's hardware Back key (Microsoft.Xna.Framework.Input.GamePad). On a desktop
' Escape is Back. As on the phone, one press is reported once: on the first call after Escape goes
' down, then not again until it is released and pressed anew. Compiled into the game, this type
' takes precedence over MonoGame's.
Imports Microsoft.Xna.Framework

Namespace Global.Microsoft.Xna.Framework.Input
    Public Class GamePad
        Private Shared mbEscapeIngedrukt As Boolean

        Public Shared Function GetState(ByVal playerIndex As PlayerIndex) As GamePadState
            Dim bEscape As Boolean = Keyboard.GetState().IsKeyDown(Keys.Escape)
            Dim bNieuw As Boolean = bEscape And Not mbEscapeIngedrukt
            mbEscapeIngedrukt = bEscape
            If bNieuw Then
                Return New GamePadState(Vector2.Zero, Vector2.Zero, 0, 0, Buttons.Back)
            End If
            Return GamePadState.Default
        End Function
    End Class
End Namespace
