''' <summary>
''' Starts the game and runs it until it exits.
''' </summary>
Module Program
    Sub Main()
        Using oGame As New Game
            oGame.Run()
        End Using
    End Sub
End Module
