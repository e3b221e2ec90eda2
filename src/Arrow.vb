' Holds an arrow's texture and screen rectangle; each arrow starts inactive until Active is set.
Imports Microsoft.Xna.Framework.Graphics
Imports Microsoft.Xna.Framework
Public Class Arrow
    Property Active As Boolean
    Property Texture As Texture2D
    Property Rect As Rectangle

    Public Sub New(ByVal texture As Texture2D, ByVal rect As Rectangle)
        Active = False
        Me.Texture = texture
        Me.Rect = rect
    End Sub
End Class
