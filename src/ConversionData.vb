' Holds the folder, security, file and attachment arrays of one conversion, and each getter
' returns an empty array instead of Nothing. Folders arrive as ASObject rows through setFolders.
' It registers each new FolderKey in a lookup table, then links every folder to its parent through
' that table, and finally builds slash-joined relative WebDAV paths from those parent chains.
' getFolder reads the same table, so it finds folders registered by any earlier setFolders call.
Option Compare Text
Imports com.TheSilentGroup.Fluorine
Public Class ConversionData

    Dim u As New Utilities

    'Folders
    Private _folders As Array
    ''' <summary>
    ''' This table persists across setFolders calls, while _folders is replaced by only the folders
    ''' new to the latest call. Keys are strings, so getFolder converts its Long with ToString.
    ''' </summary>
    Private _htFolders As New Hashtable

    Public ReadOnly Property folders As Array
        Get
            If _folders Is Nothing Then
                Dim al As New ArrayList
                Return al.ToArray
            Else
                Return _folders
            End If
        End Get
    End Property
    Public Function getFolder(folderKey As Long) As Folder
        If _htFolders.Contains(folderKey.ToString) Then
            Return _htFolders(folderKey.ToString)
        Else
            Return Nothing
        End If
    End Function
    Public Sub setFolders(list As Array)

        Dim folderList As New ArrayList

        For i = 0 To list.Length - 1
            Dim item As ASObject = list(i)
            Dim idx As String = u.OverrideBlank(item("FolderKey"))
            ' A repeated FolderKey, whether in this list or an earlier one, is skipped, so the
            ' first row wins.
            If Not _htFolders.Contains(idx) Then
                Dim folderItem As New Folder(item)
                _htFolders.Add(idx, folderItem)
                folderList.Add(folderItem)
            End If
        Next

        'Parent
        For i = 0 To folderList.Count - 1
            Dim folderItem As Folder = folderList.Item(i)
            Dim folderKey As Long = folderItem.parentFolderKey
            ' A parent key of zero or below, or one not in the table, leaves parentFolder Nothing,
            ' so that folder acts as a root when paths are built.
            If folderKey > 0 Then
                If _htFolders.Contains(folderKey.ToString) Then
                    folderItem.parentFolder = _htFolders(folderKey.ToString)
                End If
            End If
        Next

        'webDAV Path
        For i = 0 To folderList.Count - 1
            Dim folderItem As Folder = folderList.Item(i)
            With folderItem
                If .webDavPath = "" Then
                    .webDavRelativePath = setFolderPath(folderItem)
                    ' A root yields "", its child A yields "/A" and grandchild B yields "/A/B",
                    ' which is trimmed here to "A/B"; the root's own name never appears.
                    If .webDavRelativePath.StartsWith("/") Then
                        If .webDavRelativePath.Length > 1 Then
                            .webDavRelativePath = .webDavRelativePath.Substring(1)
                        End If
                    End If
                End If
            End With
        Next

        _folders = folderList.ToArray
    End Sub
    ''' <summary>
    ''' Recurses up parentFolder until it reaches a folder without a parent, so every parent chain
    ''' must end.
    ''' </summary>
    Private Function setFolderPath(ByRef folderItem As Folder) As String
        If folderItem.parentFolder Is Nothing Then
            Return ""
        Else
            Return setFolderPath(folderItem.parentFolder) & "/" & folderItem.folderName
        End If
    End Function

    'Security
    Private _security As Array
    ''' <summary>
    ''' Security, files and attachments share one pattern: the setter stores the array as given, and
    ''' the getter substitutes a new empty array while it is Nothing.
    ''' </summary>
    Property security As Array
        Get
            If _security Is Nothing Then
                Dim al As New ArrayList
                Return al.ToArray
            Else
                Return _security
            End If
        End Get
        Set(value As Array)
            _security = value
        End Set
    End Property

    'Files
    Private _files As Array
    Property files As Array
        Get
            If _files Is Nothing Then
                Dim al As New ArrayList
                Return al.ToArray
            Else
                Return _files
            End If
        End Get
        Set(value As Array)
            _files = value
        End Set
    End Property

    'Attachments
    Private _attachments As Array
    Property attachments As Array
        Get
            If _attachments Is Nothing Then
                Dim al As New ArrayList
                Return al.ToArray
            Else
                Return _attachments
            End If
        End Get
        Set(value As Array)
            _attachments = value
        End Set
    End Property

End Class
