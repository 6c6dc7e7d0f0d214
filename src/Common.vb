''' <summary>
''' Shared logging and message boxes for the configuration tool.
''' </summary>
Public Module Common

    ''' <summary>
    ''' Appends a time-stamped line to WebDAVConfig.log in the program's folder.
    ''' </summary>
    Public Sub logMessage(msg As String)
        Try
            System.IO.File.AppendAllText(System.IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "WebDAVConfig.log"), Now.ToString("yyyy-MM-dd HH:mm:ss.fff") & " " & msg & vbCrLf)
        Catch ex As Exception
        End Try
    End Sub

    Public Function showMsgBox(prompt As String, style As MsgBoxStyle, title As String) As MsgBoxResult
        Return MsgBox(prompt, style, title)
    End Function

End Module
