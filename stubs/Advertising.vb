' Stand-in for the phone's ad SDK (Microsoft.Advertising.Mobile.Xna), an ad service that a desktop
' does not have. There is no ad server, so every ad reports an error on its first update and
' nothing is ever drawn.
Imports Microsoft.Xna.Framework

Namespace Global.Microsoft.Advertising
    Public Class AdErrorEventArgs
        Inherits EventArgs
    End Class
End Namespace

Namespace Global.Microsoft.Advertising.Mobile.Xna
    Public Class AdGameComponent
        Public Shared Property Current As AdGameComponent

        Private ReadOnly moAds As New List(Of DrawableAd)

        Public Shared Sub Initialize(ByVal game As Game, ByVal applicationId As String)
            Current = New AdGameComponent
        End Sub

        Public Function CreateAd(ByVal adUnitId As String, ByVal displayRectangle As Rectangle) As DrawableAd
            Dim ad As New DrawableAd With {.DisplayRectangle = displayRectangle}
            moAds.Add(ad)
            Return ad
        End Function

        Public Sub Update(ByVal gameTime As GameTime)
            For Each ad In moAds
                ad.Update()
            Next
        End Sub

        ' There is no ad to draw.
        Public Sub Draw(ByVal gameTime As GameTime)
        End Sub
    End Class

    Public Class DrawableAd
        Property DisplayRectangle As Rectangle
        Public Event AdRefreshed As EventHandler
        Public Event ErrorOccurred As EventHandler(Of Global.Microsoft.Advertising.AdErrorEventArgs)

        Private mbGemeld As Boolean

        ' No ad server answers: the first update reports that once.
        Friend Sub Update()
            If mbGemeld Then Return
            mbGemeld = True
            RaiseEvent ErrorOccurred(Me, New Global.Microsoft.Advertising.AdErrorEventArgs)
        End Sub
    End Class
End Namespace
