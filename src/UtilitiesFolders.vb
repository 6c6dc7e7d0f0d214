Imports System.IO

Partial Public Class Utilities

    ''' <summary>
    ''' With create, a missing folder is made. Returns whether the folder exists afterwards, False
    ''' rather than an exception when it cannot be made.
    ''' </summary>
    Public Function FolderExists(ByVal path As String, Optional ByVal create As Boolean = False) As Boolean

        Try
            If create AndAlso Not Directory.Exists(path) Then Directory.CreateDirectory(path)
            Return Directory.Exists(path)
        Catch ex As Exception
            Return False
        End Try

    End Function

End Class
