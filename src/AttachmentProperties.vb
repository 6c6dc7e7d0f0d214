''' <summary>
''' Splits an underscore-delimited attachment name: part one is the entity, part two the key, and
''' parts three to five the year, month and day.
''' </summary>
Public Class AttachmentProperties

    Public entity As String
    Public entityKey As Long
    Public dateAdded As Date
    Public size As Long
    Dim u As New Utilities

    Public Sub New(Optional path As String = "")

        If path.Length = 0 Then Return

        Dim arr() As String
        arr = path.Split("_")

        If arr.Length >= 5 Then

            entity = u.OverrideBlank(arr(0))
            entityKey = u.OverrideBlank(arr(1), 0, "")

            ' An impossible combination such as month 13 makes the Date constructor throw, so
            ' today's date is used instead.
            Try
                dateAdded = New Date(u.OverrideBlank(arr(2), 0, ""), u.OverrideBlank(arr(3), 0, ""), u.OverrideBlank(arr(4), 0, ""))
            Catch ex As Exception
                dateAdded = Today()
            End Try


        End If

    End Sub

End Class
