Imports System.IO

''' <summary>
''' Keeps the memories' text (estado.memAllToString) in a file beside the program.
''' </summary>
Public Class Memories
    Shared ReadOnly Property fileName As String
        Get
            Return Path.Combine(Application.StartupPath, "memories.txt")
        End Get
    End Property

    ''' <summary>
    ''' The saved text, or "" when nothing was saved yet.
    ''' </summary>
    Public Shared Function readMemoriesString() As String
        If Not File.Exists(fileName) Then Return ""
        Return File.ReadAllText(fileName)
    End Function

    Public Shared Sub writeMemoriesString(s As String)
        File.WriteAllText(fileName, s)
    End Sub
End Class
