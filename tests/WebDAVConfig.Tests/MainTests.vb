''' <summary>
''' The window as the program starts it: its settings, Save Settings and Test Connection.
''' </summary>
Public Class MainTests
    Inherits SettingsTest

    ''' <summary>
    ''' xUnit builds a new instance of this class for each test, so every test gets its own unshown
    ''' window, which Dispose releases.
    ''' </summary>
    Private ReadOnly window As New Main

    ''' <summary>
    ''' The tests that save call this first. It supplies the URL and the file, log and temp paths
    ''' under the test folder. AFailedSaveStopsWhatFollowsIt then blanks the file path so that the
    ''' save fails.
    ''' </summary>
    Private Sub fillRequired(url As String)
        window.txtWebURL.Text = url
        window.txtFilePath.Text = Path.Combine(Folder, "dav")
        window.txtLogPath.Text = Path.Combine(Folder, "log")
        window.txtTempPath.Text = Path.Combine(Folder, "temp")
    End Sub

    <Fact>
    Public Sub OpensOnTheConfigurationTabWithTheSavedSettings()
        ' The settings are written and Restart is called before Show, so the text boxes can only
        ' get these values back through what saveConfig stored.
        Assert.True(New Config With {.webURL = "http://site/", .filePath = "/data/dav", .projectFolder = Config.PROJECT_FOLDER_NUMBER_NAME}.saveConfig())
        Restart()
        window.Show()
        ' At start the tab control holds only the configuration page. Tests that need the
        ' conversion page must add it themselves.
        Assert.Equal({window.tabConfig}, window.tabMain.TabPages.Cast(Of TabPage))
        Assert.Equal("http://site/", window.txtWebURL.Text)
        Assert.Equal("/data/dav", window.txtFilePath.Text)
        ' With the project folder set to PROJECT_FOLDER_NUMBER_NAME, the project format box is
        ' expected to be visible.
        Assert.True(window.cboProjectFormat.Visible)
    End Sub

    <Fact>
    Public Sub SaveSettingsWritesBothFilesWithTheTypedValuesAndThePasswordEncrypted()
        window.Show()
        fillRequired("http://site/")
        window.txtWebDBServer.Text = "db1"
        window.txtWebDBDatabase.Text = "Docs"
        window.txtWebDBUserID.Text = "dav"
        window.txtWebDBPassword.Text = "pa$$ word"
        ' Dialogs records each message as "caption: text". The save reports success through
        ' exactly one such message.
        Using dialogs As New Dialogs
            window.btnSave.PerformClick()
            Assert.Equal({"WebDAV Configuration: Configuration saved successfully"}, dialogs.Shown)
        End Using

        Assert.Equal("http://site/", Setting(SettingsFile, "WebURL"))
        ' The settings file must not hold the typed password as it is. Decrypt with its default
        ' arguments must return the original, and a fresh Config after Restart must hand back the
        ' plain value.
        Dim password As String = Setting(SettingsFile, "WebDBPassword")
        Assert.NotEqual("pa$$ word", password)
        Assert.Equal("pa$$ word", New Utilities().Decrypt(password))
        Restart()
        Assert.Equal("pa$$ word", New Config().webDBPassword)

        Dim webConfig As String = Path.Combine(Folder, "Web.config")
        Assert.Equal("http://site/", Setting(webConfig, "WMJURL"))
        ' With encryption off, the four database fields are joined after Trusted_Connection=false.
        ' The password goes into Web.config unchanged, spaces and "$" included.
        Assert.Equal("Trusted_Connection=false;server=db1;database=Docs;User ID=dav;password=pa$$ word", Setting(webConfig, "ConnectionString"))
        ' The log file is the log folder joined to "\WebDAVLog.txt" by plain string concatenation.
        Assert.Equal(Path.Combine(Folder, "log") & "\WebDAVLog.txt", Setting(webConfig, "LogFile"))
        ' Without a subfolder, SkipUpdateCheck is written as "False" and ClientFolderOption as
        ' "0".
        Assert.Equal("False", Setting(webConfig, "SkipUpdateCheck"))
        Assert.Equal("0", Setting(webConfig, "ClientFolderOption"))
    End Sub

    <Fact>
    Public Sub SaveSettingsWritesWebConfigIntoTheSubFolderWithItsLastName()
        ' With a subfolder path set, Web.config goes into that folder rather than the base folder.
        ' SubFolderPath keeps only the last name, "dav", and SkipUpdateCheck becomes "True".
        Dim subFolder As String = Path.Combine(Folder, "site", "dav")
        Directory.CreateDirectory(subFolder)
        window.Show()
        fillRequired("http://site/")
        window.txtSubFolderPath.Text = Folder & "\site\dav"
        Using New Dialogs
            window.btnSave.PerformClick()
        End Using
        Assert.False(File.Exists(Path.Combine(Folder, "Web.config")))
        Assert.Equal("dav", Setting(Path.Combine(subFolder, "Web.config"), "SubFolderPath"))
        Assert.Equal("True", Setting(Path.Combine(subFolder, "Web.config"), "SkipUpdateCheck"))
        ' A trailing backslash must still give "dav", not an empty last name.
        window.txtSubFolderPath.Text &= "\"
        Using New Dialogs
            window.btnSave.PerformClick()
        End Using
        Assert.Equal("dav", Setting(Path.Combine(subFolder, "Web.config"), "SubFolderPath"))
    End Sub

    ''' <summary>
    ''' Load runs before the window shows, so the update check must not be read as hidden then.
    ''' </summary>
    <Fact>
    Public Sub UpdateCheckKeepsItsSavedValueAtLoad()
        Assert.True(New Config With {.webURL = "http://site/", .checkForUpdates = True}.saveConfig())
        Restart()
        ' Main_Load is invoked directly without Show, so the window is still hidden while Load
        ' reads the saved value.
        GetType(Main).GetMethod("Main_Load", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(window, {window, EventArgs.Empty})
        Assert.True(window.chkCheckForUpdates.Checked)
    End Sub

    <Fact>
    Public Sub SaveRefusesAFormWithoutUrlOrDatabase()
        ' Neither a URL nor database fields are filled, so the single message is the refusal, and
        ' no Web.config is written.
        window.Show()
        Using dialogs As New Dialogs
            window.btnSave.PerformClick()
            Assert.Equal(1, dialogs.Shown.Count)
            Assert.Contains("You must have either a URL to the website or a valid database connection", dialogs.Shown(0))
        End Using
        Assert.False(File.Exists(Path.Combine(Folder, "Web.config")))
    End Sub

    ''' <summary>
    ''' When the form fails to save, the runs do not start and Cancel keeps the window open.
    ''' </summary>
    <Fact>
    Public Sub AFailedSaveStopsWhatFollowsIt()
        window.Show()
        ' The conversion tab is not in the page list at start, so it is added to reach its
        ' buttons.
        window.tabMain.TabPages.Add(window.tabConvert)
        window.tabMain.SelectedTab = window.tabConvert
        fillRequired("http://localhost:9/")
        window.txtFilePath.Text = ""
        For Each button In {window.btnBeginConversion, window.btnVerifyNames, window.btnSetAttSize, window.btnCancel}
            ' Each button first shows a prompt that Dialogs answers "Yes". The second message must
            ' be the configuration error about the blank file path.
            Using dialogs As New Dialogs("Yes")
                button.PerformClick()
                Assert.Equal(2, dialogs.Shown.Count)
                Assert.StartsWith("Configuration Errors: File Storage Path is required", dialogs.Shown(1))
            End Using
        Next
        ' Cancel on a failed save leaves the window open.
        Assert.True(window.Visible)
    End Sub

    ''' <summary>
    ''' The encryption choice is read back at the next start, so the following save still
    ''' encrypts the connection string.
    ''' </summary>
    <Fact>
    Public Sub EncryptConnectionStringSurvivesARestart()
        ' No password is given, so after a new save the decrypted connection string must end with
        ' an empty "password=".
        Assert.True(New Config With {.webDBServer = "db1", .webDBDatabase = "Docs", .webDBUserID = "dav", .webDBEncryptConnectionString = True}.saveConfig())
        Restart()
        window.Show()
        Assert.True(window.chkDBEncryptConnectionString.Checked)
        fillRequired("http://site/")
        Using New Dialogs
            window.btnSave.PerformClick()
        End Using
        Dim stored As String = Setting(Path.Combine(Folder, "Web.config"), "ConnectionString")
        Assert.Equal("Trusted_Connection=false;server=db1;database=Docs;User ID=dav;password=", New Utilities().Decrypt(stored))
    End Sub

    ''' <summary>
    ''' A first start has no URL; Test Connection saves the typed one and must use it.
    ''' </summary>
    <Fact>
    Public Sub TestConnectionUsesTheUrlJustSaved()
        Using service As New ServiceStandIn("{companies: []}")
            window.Show()
            fillRequired(service.Url)
            Using dialogs As New Dialogs
                window.btnTestWebURL.PerformClick()
                Assert.Equal({"WebDAV Configuration: Connection to Website URL is successful"}, dialogs.Shown)
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' The window is released before the base class cleans up.
    ''' </summary>
    Public Overrides Sub Dispose()
        window.Dispose()
        MyBase.Dispose()
    End Sub

End Class
