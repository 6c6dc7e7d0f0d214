Option Compare Text

Imports System.Configuration
Imports System.Data.SqlClient

Public Class Config
    Private u As New Utilities
    Private webConfig As Configuration
    Private webAppSettings As KeyValueConfigurationCollection


    'Web Server
    Public webURL As String = "" 'The URL for the FileManager website

    'Settings
    Public checkForUpdates As Boolean = True 'Specifies if the automatic update feature should be enabled.

    'Database Connection
    Public subFolderPath As String = "" 'Used to indicate the WebDAV will be deployed in a sub-folder of the WebURL location (Optional)        (SubFolderPath = 'WebURL') \ (value)
    Public webDBServer As String = "" 'The name of the database server
    Public webDBDatabase As String = "" 'The name of the database
    Public webDBUserID As String = "" 'The User ID used to log on to the database
    Public webDBPassword As String = "" 'The Password used to log on to the database
    Public webDBEncryptConnectionString As Boolean = False 'WebDAV uses an SQL cookbook to obtain a encrypted SQL connection string via the register procedure 150.  This should be set to TRUE if you want this connection string to be encrypted.

    'File Information
    Public filePath As String = "" 'Full path used for file storage.  If UseCompanyKey = True, a subfolder for the companykey will automatically be appended to the path.
    Public logPath As String = "" 'Full path used for the WebDAV log file
    Public tempPath As String = "" 'Full path used for the temp directory maintained by WebDAV
    Public useDefaultAttPath As Boolean = True 'Indicates if the default attachment file location [/attachments] should be used.  If set to false, the attPath must be set.
    Public attPath As String = "" 'Full path used for email attachments.
    Public useDefaultReviewPath As Boolean = True 'Indicates if the default Review file location [/review] should be used.  If set to false, the reviewPath must be set.
    Public useDefaultArchivePath As Boolean = True 'Indicates if the default archive file location [/archive] should be used.  If set to false, the archivePath must be set.
    Public reviewPath As String = "" 'Full path used for the Review database.  If set to blank, the default location for the Reviews will be used.  If the path is specified, it will be used instead.
    Public archivePath As String = "" 'Full path used for the archived databases.  If UseCompanyKey = True, a subfolder for the companykey will automatically be appended to the path.

    'Folder Structure Settings
    Public useCompanyKey As Boolean = False 'Indicates if the Company Key should be used as a subfolder in the file structure.
    ''' <summary>
    ''' These defaults match the fallbacks used in New, so a missing key and a fresh instance give
    ''' the same result.
    ''' </summary>
    Public clientFolder As String = CLIENT_FOLDER_ID
    Public clientFormat As String = CLIENT_FORMAT_DASH
    Public projectFolder As String = PROJECT_FOLDER_NUMBER
    Public projectFormat As String = PROJECT_FORMAT_DASH
    Public companyKey As Long
    Public moveFiles As Boolean 'Options exist to specify if Project folders should be moved if certain project information changes.  This can cause name conflicts if the same folder name exists with a different letter casing.
    Public oldDAPath As String = "" 'This is used if moveFiles is checked.  This specifies the old WebDAV path (with the Company/Client folder) to change the file paths.

    Public includeInactiveProjects As Boolean = True ' This will enable WebDAV to traverse the archive file structure when getting files for the client/project
    Public archiveInactiveProjects As Boolean = True ' This is used to specify that any projects that go to an inactive phase will automatically have their files archived.

    'Indexing
    Public indexingServer As String = ""
    Public indexingCatalog As String = ""
    Public indexingPath As String = ""


    'File Path Settings
    Public Const SEPARATOR_SPACE = " "
    Public Const SEPARATOR_DASH = "-"
    Public Const SEPARATOR_SPACE_DASH = " - "
    Public Const CLIENT_FOLDER_NOT_USED = "Not used"
    Public Const CLIENT_FOLDER_ID = "Client ID"
    Public Const CLIENT_FOLDER_ID_NAME = "Client ID and Name"
    Public Const CLIENT_FORMAT_SPACE = "Client ID Name"
    Public Const CLIENT_FORMAT_DASH = "Client ID-Name"
    Public Const CLIENT_FORMAT_SPACE_DASH = "Client ID - Name"
    Public Const PROJECT_FOLDER_NUMBER = "Project Number"
    Public Const PROJECT_FOLDER_NUMBER_NAME = "Project Number and Name"
    Public Const PROJECT_FORMAT_SPACE = "Project Number Name"
    Public Const PROJECT_FORMAT_DASH = "Project Number-Name"
    Public Const PROJECT_FORMAT_SPACE_DASH = "Project Number - Name"
    ''' <summary>
    ''' The numbers of these members are what is written to Web.config, and NOT_USED is fixed at -1.
    ''' </summary>
    Enum ClientOption
        NOT_USED = -1
        ID
        NAME
        ID_NAME
    End Enum
    Enum ProjectOption
        NUMBER
        NUMBER_NAME
    End Enum

    Public ReadOnly Property isSubFolder() As Boolean
        Get
            Return (u.OverrideBlank(subFolderPath).Length > 0)
        End Get
    End Property

    ''' <summary>
    ''' Missing keys keep the field defaults above. A failure part-way through is shown to the user
    ''' rather than thrown, so fields not reached yet also keep their defaults.
    ''' </summary>
    Public Sub New()
        Try
            ' The keys are lowered before matching, so their case in the file does not matter.
            For Each s As String In ConfigurationManager.AppSettings
                Select Case s.ToLower
                    Case "subfolderpath" : subFolderPath = getAppSetting(s)
                    Case "weburl" : webURL = getAppSetting(s)
                    ' A literal True or False selects the Boolean overload of getAppSetting. The
                    ' folder options pass a string fallback instead.
                    Case "checkforupdates" : checkForUpdates = getAppSetting(s, True)
                    Case "webdbserver" : webDBServer = getAppSetting(s)
                    Case "webdbdatabase" : webDBDatabase = getAppSetting(s)
                    Case "webdbuserid" : webDBUserID = getAppSetting(s)
                    ' Stored encrypted and decrypted on load. This must pair with the Encrypt call
                    ' in saveConfig.
                    Case "webdbpassword" : webDBPassword = u.Decrypt(getAppSetting(s), True)
                    Case "webdbencryptconnectionstring" : webDBEncryptConnectionString = getAppSetting(s, False)
                    Case "filepath" : filePath = getAppSetting(s)
                    Case "logpath" : logPath = getAppSetting(s)
                    Case "temppath" : tempPath = getAppSetting(s)
                    Case "usedefaultattpath" : useDefaultAttPath = getAppSetting(s, True)
                    Case "attpath" : attPath = getAppSetting(s)
                    Case "usedefaultreviewpath" : useDefaultReviewPath = getAppSetting(s, True)
                    Case "usedefaultarchivepath" : useDefaultArchivePath = getAppSetting(s, True)
                    Case "reviewpath" : reviewPath = getAppSetting(s)
                    Case "archivepath" : archivePath = getAppSetting(s)
                    Case "usecompanykey" : useCompanyKey = getAppSetting(s, False)
                    Case "clientfolder" : clientFolder = getAppSetting(s, CLIENT_FOLDER_ID)
                    Case "clientformat" : clientFormat = getAppSetting(s, CLIENT_FORMAT_DASH)
                    Case "projectfolder" : projectFolder = getAppSetting(s, PROJECT_FOLDER_NUMBER)
                    Case "projectformat" : projectFormat = getAppSetting(s, PROJECT_FORMAT_DASH)
                    Case "olddapath" : oldDAPath = getAppSetting(s)
                    Case "includeinactiveprojects" : includeInactiveProjects = getAppSetting(s, True)
                    Case "archiveinactiveprojects" : archiveInactiveProjects = getAppSetting(s, True)
                    Case "indexingserver" : indexingServer = getAppSetting(s)
                    Case "indexingcatalog" : indexingCatalog = getAppSetting(s)
                    Case "indexingpath" : indexingPath = getAppSetting(s)
                End Select
            Next
        Catch ex As Exception
            Common.showMsgBox("Error loading the Application config file: " & ex.Message, MsgBoxStyle.Exclamation, "WebDAV Configuration")
        End Try
    End Sub
    Private Function getAppSetting(key As String, Optional override As String = "") As String
        Return u.OverrideBlank(ConfigurationManager.AppSettings(key), override)
    End Function

    Private Function getAppSetting(key As String, override As Boolean) As Boolean
        Return u.OverrideBlank(getAppSetting(key), override, "")
    End Function
    ''' <summary>
    ''' Saves in two stages: this tool's own settings, then the server's Web.config. If the first
    ''' stage fails it returns False with no message. If the second fails, the first save has
    ''' already happened and is not undone.
    ''' </summary>
    Public Function saveConfig() As Boolean
        Try
            Dim config As Configuration = ConfigurationManager.OpenExeConfiguration(ConfigurationUserLevel.None)

            setAppSetting(config, "WebURL", webURL)
            setAppSetting(config, "SubFolderPath", subFolderPath)
            setAppSetting(config, "CheckForUpdates", checkForUpdates.ToString)
            setAppSetting(config, "WebDBServer", webDBServer)
            setAppSetting(config, "WebDBDatabase", webDBDatabase)
            setAppSetting(config, "WebDBUserID", webDBUserID)
            ' Must use the same Encrypt flag as the Decrypt call in New, or the saved password
            ' will not read back.
            setAppSetting(config, "WebDBPassword", u.Encrypt(webDBPassword, True))
            ' This Boolean, and IncludeInactiveProjects and ArchiveInactiveProjects below, are
            ' passed as strings by implicit conversion, so they are stored as "True" or "False".
            setAppSetting(config, "webDBEncryptConnectionString", webDBEncryptConnectionString)
            setAppSetting(config, "FilePath", filePath)
            setAppSetting(config, "LogPath", logPath)
            setAppSetting(config, "TempPath", tempPath)
            setAppSetting(config, "UseDefaultAttPath", useDefaultAttPath.ToString)
            setAppSetting(config, "AttPath", attPath)
            setAppSetting(config, "UseDefaultReviewPath", useDefaultReviewPath.ToString)
            setAppSetting(config, "UseDefaultArchivePath", useDefaultArchivePath.ToString)
            setAppSetting(config, "ReviewPath", reviewPath)
            setAppSetting(config, "ArchivePath", archivePath)
            setAppSetting(config, "UseCompanyKey", useCompanyKey.ToString)
            setAppSetting(config, "ClientFolder", clientFolder)
            setAppSetting(config, "ClientFormat", clientFormat)
            setAppSetting(config, "ProjectFolder", projectFolder)
            setAppSetting(config, "ProjectFormat", projectFormat)
            setAppSetting(config, "OldDAPath", oldDAPath)
            setAppSetting(config, "IncludeInactiveProjects", includeInactiveProjects)
            setAppSetting(config, "ArchiveInactiveProjects", archiveInactiveProjects)
            setAppSetting(config, "IndexingServer", indexingServer)
            setAppSetting(config, "IndexingCatalog", indexingCatalog)
            setAppSetting(config, "IndexingPath", indexingPath)
            config.Save(ConfigurationSaveMode.Modified)
        Catch ex As Exception
            Return False
        End Try

        Try
            'Open Web.config for this WebDAV server
            Dim configMap As New ExeConfigurationFileMap
            ' With a subfolder set, Web.config is looked for inside it. Otherwise only the bare
            ' file name is used.
            If subFolderPath.Length > 0 Then
                configMap.ExeConfigFilename = u.EndsWith(subFolderPath, "\") & "Web.config"
            Else
                configMap.ExeConfigFilename = "Web.config"
            End If

            webConfig = ConfigurationManager.OpenMappedExeConfiguration(configMap, ConfigurationUserLevel.None)
        Catch ex As Exception
            Common.showMsgBox("Error loading the Web.config file for this WebDAV server: " & ex.Message, MsgBoxStyle.Exclamation, "WebDAV Configuration")
        End Try

        ' Catches the case where no Web.config has been loaded. If loading threw, the user has
        ' already seen one message.
        If webConfig Is Nothing Then
            Common.showMsgBox("Error loading the Web.config file for this WebDAV server", MsgBoxStyle.Exclamation, "WebDAV Configuration")
            Return False
        End If

        Try
            setAppSetting(webConfig, "WMJURL", webURL)
            Dim subFolderName As String = ""
            ' Keeps only the text after the last backslash, so "C:\inetpub\dav" and "C:\inetpub\dav\"
            ' give "dav". A path with no backslash is kept whole, because LastIndexOf returns -1.
            If subFolderPath.Length > 0 Then
                Dim trimmedPath As String = subFolderPath.TrimEnd("\"c)
                Dim index As Integer = trimmedPath.LastIndexOf("\")
                If index < trimmedPath.Length Then subFolderName = trimmedPath.Substring(index + 1)
            End If
            setAppSetting(webConfig, "SubFolderPath", subFolderName)
            ' The server's flag has the opposite meaning, so the value is negated.
            setAppSetting(webConfig, "SkipUpdateCheck", (Not checkForUpdates).ToString)

            ' The server gets a connection string only when server, database and user are all set.
            ' Otherwise the key is cleared. The password may be blank.
            If webDBServer.Length > 0 And webDBDatabase.Length > 0 And webDBUserID.Length > 0 Then
                If webDBEncryptConnectionString Then
                    ' Uses the same Encrypt flag as the stored password.
                    setAppSetting(webConfig, "ConnectionString", u.Encrypt(connectionString, True))
                Else
                    setAppSetting(webConfig, "ConnectionString", connectionString)
                End If
            Else
                setAppSetting(webConfig, "ConnectionString", "")
            End If
            setAppSetting(webConfig, "DAVFilePath", filePath)
            ' logPath is a directory. The server receives a file path inside it with the fixed
            ' name WebDAVLog.txt.
            setAppSetting(webConfig, "LogFile", u.EndsWith(logPath, "\") & "WebDAVLog.txt")
            setAppSetting(webConfig, "DAVTempPath", tempPath)

            ' With the default in use, a blank path is written. The custom attPath stays in this
            ' tool's settings but is not passed to the server.
            If useDefaultAttPath Then
                setAppSetting(webConfig, "AttachmentFilePath", "")
            Else
                setAppSetting(webConfig, "AttachmentFilePath", attPath)
            End If

            If useDefaultReviewPath Then
                setAppSetting(webConfig, "ReviewFilePath", "")
            Else
                setAppSetting(webConfig, "ReviewFilePath", reviewPath)
            End If

            If useDefaultArchivePath Then
                setAppSetting(webConfig, "ArchiveFilePath", "")
            Else
                setAppSetting(webConfig, "ArchiveFilePath", archivePath)
            End If

            ' Company Key
            Dim selectedClientOption As ClientOption = ClientOption.ID
            Dim clientSeparator As String = ""
            Select Case clientFolder
                Case CLIENT_FOLDER_ID : selectedClientOption = ClientOption.ID
                Case CLIENT_FOLDER_ID_NAME : selectedClientOption = ClientOption.ID_NAME
                Case CLIENT_FOLDER_NOT_USED : selectedClientOption = ClientOption.NOT_USED
            End Select
            ' The separator is only written for ID_NAME. Any other option, or an unknown format,
            ' writes an empty separator.
            If selectedClientOption = ClientOption.ID_NAME Then
                Select Case clientFormat
                    Case CLIENT_FORMAT_DASH : clientSeparator = SEPARATOR_DASH
                    Case CLIENT_FORMAT_SPACE : clientSeparator = SEPARATOR_SPACE
                    Case CLIENT_FORMAT_SPACE_DASH : clientSeparator = SEPARATOR_SPACE_DASH
                End Select
            End If
            ' CStr on the enum writes its number, not its name: NOT_USED gives "-1", ID gives "0"
            ' and ID_NAME gives "2". Reordering or renumbering ClientOption changes what the
            ' server reads.
            setAppSetting(webConfig, "ClientFolderOption", CStr(selectedClientOption))
            setAppSetting(webConfig, "ClientFolderSeparator", clientSeparator)

            ' Project 
            Dim selectedProjectOption As ProjectOption = ProjectOption.NUMBER
            Dim projectSeparator As String = ""
            Select Case projectFolder
                Case PROJECT_FOLDER_NUMBER : selectedProjectOption = ProjectOption.NUMBER
                Case PROJECT_FOLDER_NUMBER_NAME : selectedProjectOption = ProjectOption.NUMBER_NAME
            End Select
            If selectedProjectOption = ProjectOption.NUMBER_NAME Then
                Select Case projectFormat
                    Case PROJECT_FORMAT_DASH : projectSeparator = SEPARATOR_DASH
                    Case PROJECT_FORMAT_SPACE : projectSeparator = SEPARATOR_SPACE
                    Case PROJECT_FORMAT_SPACE_DASH : projectSeparator = SEPARATOR_SPACE_DASH
                End Select
            End If
            ' Writes the number of the ProjectOption member, NUMBER as "0" and NUMBER_NAME as "1",
            ' so these members must keep their order.
            setAppSetting(webConfig, "ProjectFolderOption", CStr(selectedProjectOption))
            setAppSetting(webConfig, "ProjectFolderSeparator", projectSeparator)

            setAppSetting(webConfig, "IndexingServer", indexingServer)
            setAppSetting(webConfig, "IndexingCatalog", indexingCatalog)
            setAppSetting(webConfig, "IndexingPath", indexingPath)

            webConfig.Save(ConfigurationSaveMode.Modified)
        Catch ex As Exception
            Common.showMsgBox("Error saving the Web.config file for this WebDAV server", MsgBoxStyle.Exclamation, "WebDAV Configuration")
            Return False
        End Try


        Return True
    End Function
    ''' <summary>
    ''' Replaces the key by removing it and adding it again, so the key ends up holding only the new
    ''' value and is created if it was missing.
    ''' </summary>
    Private Sub setAppSetting(ByRef configFile As Configuration, key As String, value As String)
        With configFile
            If .AppSettings.Settings(key) IsNot Nothing Then
                .AppSettings.Settings.Remove(key)
            End If
            .AppSettings.Settings.Add(key, value)
        End With
    End Sub

#Region "Database"
    Public ReadOnly Property connectionString() As String
        Get
            ' Example: server db1, database Docs, user dav gives
            ' "Trusted_Connection=false;server=db1;database=Docs;User ID=dav;password=" followed
            ' by the password. Trusted_Connection=false means a SQL login is used, not Windows
            ' authentication.
            If webDBServer.Length > 0 And webDBDatabase.Length > 0 And webDBUserID.Length > 0 Then
                Return "Trusted_Connection=false;" &
                    "server=" & webDBServer & ";" &
                    "database=" & webDBDatabase & ";" &
                    "User ID=" & webDBUserID & ";" &
                    "password=" & webDBPassword
            Else
                Return ""
            End If
        End Get
    End Property


    ''' <summary>
    ''' Only SqlException is turned into a message. Any other exception reaches the caller, for
    ''' example Open on the empty string returned when a required field is blank.
    ''' </summary>
    Public Function testDBConnection() As String
        Dim result As String = ""

        Dim cnn As New SqlClient.SqlConnection
        Try
            cnn.ConnectionString = connectionString
            cnn.Open()
            result = "Test Connection Successful"
        Catch ex As SqlException
            result = "The system was not able to connect" & vbCrLf & ex.Message
        Finally
            ' Runs on every path, so a connection that opened during the test is not left open.
            cnn.Dispose()
            cnn = Nothing
        End Try

        Return result
    End Function
#End Region

#Region "Functions"
    ''' <summary>
    ''' When useCompanyKey is set, the key becomes the last folder of filePath.
    ''' </summary>
    Public Function getFilePath(companyKey As Long) As String
        If useCompanyKey Then
            Return u.EndsWith(filePath, "\") & companyKey.ToString
        Else
            Return filePath
        End If
    End Function
    ''' <summary>
    ''' With the default path, attachments sit under getFilePath, which already includes the company
    ''' key when it is in use. A custom attPath gets the key added here instead, and "attachments"
    ''' is appended in every case.
    ''' </summary>
    Public Function getAttachmentPath(companyKey As Long) As String
        If useDefaultAttPath Then
            Return u.EndsWith(getFilePath(companyKey), "\") & "attachments"
        ElseIf useCompanyKey Then
            Return u.EndsWith(attPath, "\") & companyKey.ToString & "\attachments"
        Else
            Return u.EndsWith(attPath, "\") & "attachments"
        End If
    End Function
#End Region
End Class
