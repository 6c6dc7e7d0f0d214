' Holds one folder record read from an ASObject row keyed by column names such as FolderKey and
' CompanyName; ConversionData later links parentFolder and may fill webDavRelativePath.
Imports com.TheSilentGroup.Fluorine
Public Class Folder

    Dim u As New Utilities

    Public folderKey As Long
    Public projectKey As Long
    Public parentFolderKey As Long
    Public folderName As String = ""
    Public systemPath As String = ""
    Public webDavPath As String = ""
    Public webDavRelativePath As String = ""
    Public parentFolder As Folder
    Public active As Boolean

    Public projectNumber As String = ""
    Public projectName As String = ""
    Public clientID As String = ""
    Public clientName As String = ""

    Public errorMsg As String = ""

    ''' <summary>
    ''' A Nothing row leaves zero keys, empty strings, active False and no parent.
    ''' </summary>
    Public Sub New(item As ASObject)

        If Not item Is Nothing Then

            folderKey = u.OverrideBlank(item("FolderKey"), 0, "")
            projectKey = u.OverrideBlank(item("ProjectKey"), 0, "")
            parentFolderKey = u.OverrideBlank(item("ParentFolderKey"), 0, "")
            folderName = u.OverrideBlank(item("FolderName"))
            systemPath = u.OverrideBlank(item("SystemPath"))
            webDavPath = u.OverrideBlank(item("WebDavPath"))
            webDavRelativePath = u.OverrideBlank(item("WebDavRelativePath"))
            ' Active goes through u.DBBool after OverrideBlank is given 1 as its second argument,
            ' where the key fields are given 0.
            active = u.DBBool(u.OverrideBlank(item("Active"), 1, ""))

            projectNumber = u.OverrideBlank(item("ProjectNumber"))
            projectName = u.OverrideBlank(item("ProjectName"))
            ' The CustomerID and CompanyName columns are stored as clientID and clientName.
            clientID = u.OverrideBlank(item("CustomerID"))
            clientName = u.OverrideBlank(item("CompanyName"))

        End If

    End Sub

End Class
