Imports System.IO.IsolatedStorage
Imports System.Linq.Expressions
Imports System.Reflection
Imports Microsoft.Xna.Framework
Imports Microsoft.Xna.Framework.Input

' Every test that starts a Game shares the window, the mouse and the keyboard: one at a time.
<Assembly: Xunit.CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Starts the game as Program does and gives it a person's input where SDL hands it to MonoGame:
''' the left button (read by the game through the touch stand-in) and the Escape key (Back).
''' </summary>
Module Spel
    Const Leden As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public

    ' The mouse that SDL reports to MonoGame: where it stands on the screen, and its buttons.
    Public miMuisX, miMuisY, miKnoppen As Integer

    Function Start() As RunSheepRun.Game
        Dim oGame As New RunSheepRun.Game
        LeesMuisHier()
        oGame.RunOneFrame()
        Return oGame
    End Function

    ''' <summary>
    ''' Points MonoGame's SDL_GetGlobalMouseState at miMuisX, miMuisY and miKnoppen.
    ''' </summary>
    Private Sub LeesMuisHier()
        Dim oVeld As FieldInfo = GetType(Mouse).Assembly.GetType("Sdl+Mouse").GetField("GetGlobalState")
        Dim tKnop As System.Type = oVeld.FieldType.GetMethod("Invoke").ReturnType
        Dim x = Expression.Parameter(GetType(Integer).MakeByRefType(), "x")
        Dim y = Expression.Parameter(GetType(Integer).MakeByRefType(), "y")
        Dim oLees = Expression.Block(
            Expression.Assign(x, Expression.Field(Nothing, GetType(Spel).GetField("miMuisX"))),
            Expression.Assign(y, Expression.Field(Nothing, GetType(Spel).GetField("miMuisY"))),
            Expression.Convert(Expression.Field(Nothing, GetType(Spel).GetField("miKnoppen")), tKnop))
        oVeld.SetValue(Nothing, Expression.Lambda(oVeld.FieldType, oLees, x, y).Compile())
    End Sub

    Function Veld(ByVal o As Object, ByVal naam As String) As Object
        Return o.GetType().GetField(naam, Leden).GetValue(o)
    End Function

    Function Roep(ByVal o As Object, ByVal naam As String, ByVal ParamArray args() As Object) As Object
        Return o.GetType().GetMethod(naam, Leden).Invoke(o, args)
    End Function

    Sub Frames(ByVal oGame As RunSheepRun.Game, ByVal aantal As Integer)
        For i As Integer = 1 To aantal
            oGame.RunOneFrame()
        Next
    End Sub

    ''' <summary>Holds the left button down at (x, y) of the window.</summary>
    Sub Houd(ByVal oGame As RunSheepRun.Game, ByVal x As Integer, ByVal y As Integer)
        miMuisX = oGame.Window.ClientBounds.X + x
        miMuisY = oGame.Window.ClientBounds.Y + y
        miKnoppen = 1
    End Sub

    Sub Los()
        miKnoppen = 0
    End Sub

    ''' <summary>A tap: held for one frame.</summary>
    Sub Tik(ByVal oGame As RunSheepRun.Game, ByVal x As Integer, ByVal y As Integer)
        Houd(oGame, x, y)
        oGame.RunOneFrame()
        Los()
    End Sub

    ''' <summary>Back: Escape held for one frame, then released for one.</summary>
    Sub Back(ByVal oGame As RunSheepRun.Game)
        Dim toetsen = CType(GetType(Keyboard).GetField("_keys", BindingFlags.Static Or BindingFlags.NonPublic).GetValue(Nothing), List(Of Keys))
        toetsen.Add(Keys.Escape)
        oGame.RunOneFrame()
        toetsen.Remove(Keys.Escape)
        oGame.RunOneFrame()
    End Sub

    ''' <summary>Leaves the pause or game-over screen: Back, or a tap on Exit.</summary>
    Sub Verlaat(ByVal oGame As RunSheepRun.Game, ByVal bBack As Boolean)
        If bBack Then
            Back(oGame)
        Else
            Tik(oGame, 240, 650)
        End If
    End Sub

    ''' <summary>Taps Play and lets the new game run its first frame.</summary>
    Sub Speel(ByVal oGame As RunSheepRun.Game)
        Tik(oGame, 240, 240)
        oGame.RunOneFrame()
    End Sub

    ''' <summary>Puts a new fox of the game on the sheep and returns it.</summary>
    Function VosOpSchaap(ByVal oGame As RunSheepRun.Game) As RunSheepRun.Fox
        oGame.PlaatsVijand(RunSheepRun.Type.EASY, 2)
        Dim vossen As List(Of RunSheepRun.Fox) = Veld(oGame, "moEnemies")
        vossen.Last.Position = Veld(oGame, "moSchaap").Position
        Return vossen.Last
    End Function

    ''' <summary>A first run: no saved highscores.</summary>
    Sub WisHighscores()
        Dim oStore = IsolatedStorageFile.GetUserStoreForApplication()
        If oStore.FileExists(RunSheepRun.Highscore.HIGHSCORE_FILENAME) Then
            oStore.DeleteFile(RunSheepRun.Highscore.HIGHSCORE_FILENAME)
        End If
    End Sub
End Module
