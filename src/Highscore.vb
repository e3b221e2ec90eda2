Imports System.IO.IsolatedStorage
Imports System.IO

''' <summary>
''' One table entry, saved as a "Name;Score" line in isolated storage. Sorting uses CompareTo, so
''' the highest score comes first.
''' </summary>
Public Structure Highscore
    Implements IComparable(Of Highscore)

    Public Shared HIGHSCORE_FILENAME As String = "Highscores.txt"

    'eigenschappen van een highscore
    Property Score As Integer
    Property Name As String

    Public Sub New(ByVal score As Integer, ByVal name As String)
        Me.Name = name
        Me.Score = score
    End Sub

    Public Overrides Function ToString() As String
        Return Name & ";" & Score.ToString
    End Function

    ''' <summary>
    ''' Returning Nothing from a structure gives a default entry with Score 0 and Name Nothing,
    ''' which still takes a place in the table. Only the first two fields are read, so a ';' in a
    ''' name shifts the score. A non-numeric score reads as 0.
    ''' </summary>
    Public Shared Function ConvertStringToHighscore(ByVal s As String) As Highscore
        If s.Contains(";") = False Then
            Return Nothing
        End If

        'delen opsplitsen
        Dim delen As String() = s.Split(New Char() {";"})
        Dim score As Integer
        Integer.TryParse(delen(1), score)
        Return New Highscore(score, delen(0))
    End Function

    ''' <summary>
    ''' Returns the ten best scores. On first run the file is seeded with ten defaults, and the
    ''' recursive call reads them back. Any read error is swallowed, keeping only what was read so
    ''' far.
    ''' </summary>
    Public Shared Function GetAllHighScores() As List(Of Highscore)
        Dim toReturn As New List(Of Highscore)
        Try
            'initialiseer isolated storage
            Dim oIsolatedStorage As IsolatedStorageFile
            oIsolatedStorage = IsolatedStorageFile.GetUserStoreForApplication()

            'controleer of file bestaat
            If oIsolatedStorage.FileExists(HIGHSCORE_FILENAME) Then
                'open file
                Using fileStream As IsolatedStorageFileStream = oIsolatedStorage.OpenFile(HIGHSCORE_FILENAME,
                                                                                          FileMode.Open,
                                                                                          FileAccess.Read)
                'initialiseer lijn inlezing
                Using oStreamReader As New StreamReader(fileStream)
                Dim sFileLijn As String = oStreamReader.ReadLine

                'overloop alle lijnen
                While sFileLijn IsNot Nothing

                    toReturn.Add(ConvertStringToHighscore(sFileLijn))
                    'ga naar volgende lijn
                    sFileLijn = oStreamReader.ReadLine
                End While
                toReturn.Sort()
                'sluiten
                End Using
                End Using
            Else
                CreateDummyHighscores()
                toReturn = GetAllHighScores()
            End If
        Catch ex As Exception

        End Try
        toReturn = SchiftLijst(toReturn)
        Return toReturn
    End Function

    ''' <summary>
    ''' Trims the list to the ten best before writing. If the file is missing it is seeded first, so
    ''' the recursive call takes the write branch.
    ''' </summary>
    Public Shared Sub SchrijfAlleHighscoresWeg(ByVal lijst As List(Of Highscore))
        lijst = SchiftLijst(lijst)
        Dim oIsolatedStorage As IsolatedStorageFile
        oIsolatedStorage = IsolatedStorageFile.GetUserStoreForApplication()
        'controleer of file bestaat
        If oIsolatedStorage.FileExists(HIGHSCORE_FILENAME) Then
            Try
                Dim writer As New StreamWriter(New IsolatedStorageFileStream(HIGHSCORE_FILENAME,
                                                                             FileMode.Create,
                                                                             FileAccess.Write,
                                                                             oIsolatedStorage))
                'overwrite alle highscores
                For i As Integer = 0 To lijst.Count - 1
                    writer.WriteLine(lijst(i).ToString)
                Next
                writer.Close()
            Catch ex As IsolatedStorageException

            Catch ex As Exception

            End Try
        Else

            'maak enkele highscores aan, en probeer opnieuw
            CreateDummyHighscores()
            SchrijfAlleHighscoresWeg(lijst)
        End If
    End Sub

    ''' <summary>
    ''' The order is reversed: a higher score compares as smaller, so List.Sort gives descending
    ''' scores. Ties keep no fixed order.
    ''' </summary>
    Public Function CompareTo(ByVal other As Highscore) As Integer Implements IComparable(Of Highscore).CompareTo
        'Als de eigen score groter is dan die van de andere
        If Score > other.Score Then
            Return -1
        End If

        'Als de eigen score kleiner is dan die van de andere
        If Score < other.Score Then
            Return 1
        End If

        'score is gelijk
        Return 0
    End Function

    ''' <summary>
    ''' Sorts the caller's list in place, so Last is the lowest score. An empty list throws.
    ''' </summary>
    Public Shared Function GetLaatsteHighScore(ByVal lijst As List(Of Highscore)) As Highscore
        lijst.Sort()
        Return lijst.Last
    End Function

    ''' <summary>
    ''' FileMode.Create truncates an existing file, so this wipes saved scores. It writes exactly
    ''' ten entries, enough for SchiftLijst.
    ''' </summary>
    Public Shared Sub CreateDummyHighscores()
        Try
            'initialiseer isolated storage
            Dim oIsolatedStorage As IsolatedStorageFile
            oIsolatedStorage = IsolatedStorageFile.GetUserStoreForApplication()

            'writer
            Dim writer As New StreamWriter(New IsolatedStorageFileStream(HIGHSCORE_FILENAME,
                                                                         FileMode.Create,
                                                                         FileAccess.Write,
                                                                         oIsolatedStorage))
            'schrijf highscores
            writer.WriteLine("Red;1000")
            writer.WriteLine("Green;800")
            writer.WriteLine("Blue;600")
            writer.WriteLine("Green;400")
            writer.WriteLine("Yellow;300")
            writer.WriteLine("Orange;250")
            writer.WriteLine("Purple;200")
            writer.WriteLine("Grey;150")
            writer.WriteLine("Black;100")
            writer.WriteLine("White;50")
            'close
            writer.Close()

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Sorts oLijst in place and returns its first ten. Fewer than ten entries throws
    ''' ArgumentOutOfRangeException.
    ''' </summary>
    Public Shared Function SchiftLijst(ByVal oLijst As List(Of Highscore)) As List(Of Highscore)
        oLijst.Sort()
        Dim toReturn As New List(Of Highscore)
        For k As Integer = 0 To 9
            toReturn.Add(oLijst(k))
        Next
        Return toReturn
    End Function
End Structure
