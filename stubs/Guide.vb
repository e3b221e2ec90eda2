' Stand-in for the phone's on-screen keyboard and message box (Microsoft.Xna.Framework.GamerServices
' Guide). On a desktop they are the console: the keyboard reads one line from standard input, the
' message box writes its title and text to standard output.
Imports System.Threading.Tasks
Imports Microsoft.Xna.Framework

Namespace Global.Microsoft.Xna.Framework.GamerServices
    Public Enum MessageBoxIcon
        Warning
    End Enum

    Public Class Guide
        Public Shared Function BeginShowKeyboardInput(ByVal player As PlayerIndex, ByVal title As String, ByVal description As String, ByVal defaultText As String, ByVal callback As AsyncCallback, ByVal state As Object) As IAsyncResult
            Console.WriteLine(title)
            Console.WriteLine(description)
            ' ReadLine gives Nothing at the end of input.
            Return Task.FromResult(Console.ReadLine())
        End Function

        Public Shared Function EndShowKeyboardInput(ByVal result As IAsyncResult) As String
            Return CType(result, Task(Of String)).Result
        End Function

        Public Shared Function BeginShowMessageBox(ByVal title As String, ByVal text As String, ByVal buttons As IEnumerable(Of String), ByVal focusButton As Integer, ByVal icon As MessageBoxIcon, ByVal callback As AsyncCallback, ByVal state As Object) As IAsyncResult
            Console.WriteLine(title)
            Console.WriteLine(text)
            Return Task.CompletedTask
        End Function
    End Class
End Namespace
