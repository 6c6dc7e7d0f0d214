' Backs a configuration window for the WebDAV setup. Main_Load builds one Config, passes it to a
' DORLEMEXInterface and a Conversion, copies its values into the controls with bindForm, then
' adjusts visibility with setControls. Each tracked edit marks the form dirty and reruns
' setControls. save validates the form, shows errors or warnings, writes the controls back into
' config, reconnects DORLEMEX and persists. The test buttons and every long-running run call
' save(False) first, and Conversion events update labels and progress bars while
' Application.DoEvents keeps the window responsive. Option Compare Text makes every string
' comparison below case-insensitive, including the combo-box checks and the Tag comparison on the
' file path.
Option Compare Text

Imports System.Configuration
Imports System.IO

Public Class Main
    ''' <summary>
    ''' The single Config created in Main_Load and handed to both the DORLEMEXInterface and
    ''' Conversion constructors. bindForm reads from it and save writes into it before calling
    ''' saveConfig.
    ''' </summary>
    Private config As Config
    ''' <summary>
    ''' Declared WithEvents so the Handles conversion.ErrorEvent, Progress and VerifyProgress
    ''' clauses near the end of the class bind to this instance.
    ''' </summary>
    Private WithEvents conversion As Conversion
    Private u As Utilities = New Utilities
    ''' <summary>
    ''' Set by textChangedHandler only for the controls it lists, and only outside bindForm. Cleared
    ''' after bindForm and after a successful saveConfig. Cancel and the run buttons ask about
    ''' unsaved changes when it is true.
    ''' </summary>
    Private isDirty As Boolean = False
    ''' <summary>
    ''' Rebuilt by each validateForm call and read by showErrors. Any entry here makes validateForm
    ''' return False, which stops save.
    ''' </summary>
    Private alErrors As ArrayList = New ArrayList
    ''' <summary>
    ''' Holds advisory messages from validateForm. They are shown only when there are no errors, and
    ''' they never block saving.
    ''' </summary>
    Private alWarnings As ArrayList = New ArrayList
    ''' <summary>
    ''' True while bindForm assigns control values. The TextChanged and CheckedChanged events those
    ''' assignments raise then neither mark the form dirty, rerun setControls nor trigger the
    ''' file-path cascade.
    ''' </summary>
    Private inBindForm As Boolean = False
    Private DORLEMEX As DORLEMEXInterface

    ''' <summary>
    ''' Order matters here. Config must exist before DORLEMEXInterface and Conversion are built from
    ''' it, and bindForm must fill the controls before setControls reads their values.
    ''' </summary>
    Private Sub Main_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        config = New Config
        DORLEMEX = New DORLEMEXInterface(config)
        conversion = New Conversion(config, DORLEMEX)
        bindForm()
        setControls()
    End Sub

    Private Sub clearDirty()
        isDirty = False
    End Sub

    Private Sub setDirty()
        isDirty = True
    End Sub

    ''' <summary>
    ''' Copies every shown setting from config into the controls. For each path with a "use default"
    ''' flag, the box shows a value derived from filePath and is locked; otherwise it shows the
    ''' stored path and is editable.
    ''' </summary>
    Private Sub bindForm()
        inBindForm = True
        With config
            ' When a sub-folder install is configured, the update check is forced off and hidden,
            ' as setControls and validateForm also do.
            If .isSubFolder Then
                chkCheckForUpdates.Checked = False
                chkCheckForUpdates.Visible = False
            Else
                chkCheckForUpdates.Visible = True
                chkCheckForUpdates.Checked = .checkForUpdates
            End If

            txtWebURL.Text = .webURL
            txtSubFolderPath.Text = .subFolderPath
            txtWebDBServer.Text = .webDBServer
            txtWebDBDatabase.Text = .webDBDatabase
            txtWebDBUserID.Text = .webDBUserID
            txtWebDBPassword.Text = .webDBPassword
            chkDBEncryptConnectionString.Checked = .webDBEncryptConnectionString
            txtFilePath.Text = .filePath
            ' Tag keeps the loaded file path as the baseline txtFilePath_TextChanged compares
            ' against.
            txtFilePath.Tag = .filePath
            txtLogPath.Text = .logPath
            txtTempPath.Text = .tempPath

            ' The default attachments path is built the same way txtFilePath_TextChanged builds
            ' it, from u.EndsWith on the file path plus "attachments".
            chkUseDefaultAttPath.Checked = .useDefaultAttPath
            If (.useDefaultAttPath) Then
                txtAttPath.Text = u.EndsWith(.filePath, "\") + "attachments"
                txtAttPath.Enabled = False
                btnAttPathBrowse.Enabled = False
            Else
                txtAttPath.Text = .attPath
                txtAttPath.Enabled = True
                btnAttPathBrowse.Enabled = True
            End If

            chkUseDefaultReviewPath.Checked = .useDefaultReviewPath
            If (.useDefaultReviewPath) Then
                txtReviewPath.Text = u.EndsWith(.filePath, "\") + "reviews"
                txtReviewPath.Enabled = False
                btnReviewPathBrowse.Enabled = False
            Else
                txtReviewPath.Text = .reviewPath
                txtReviewPath.Enabled = True
                btnReviewPathBrowse.Enabled = True
            End If

            chkUseDefaultArchivePath.Checked = .useDefaultArchivePath
            If (.useDefaultArchivePath) Then
                ' The default archive path is the file storage path itself, with no sub-folder
                ' name appended.
                txtArchivePath.Text = .filePath
                txtArchivePath.Enabled = False
                btnArchivePathBrowse.Enabled = False
            Else
                txtArchivePath.Text = .archivePath
                txtArchivePath.Enabled = True
                btnArchivePathBrowse.Enabled = True
            End If

            chkUseCompanyKey.Checked = .useCompanyKey

            cboClientFolder.SelectedItem = .clientFolder
            cboClientFormat.SelectedItem = .clientFormat
            cboProjectFolder.SelectedItem = .projectFolder
            cboProjectFormat.SelectedItem = .projectFormat

            txtOldDAPath.Text = .oldDAPath
            chkIncludeInactiveProjects.Checked = .includeInactiveProjects
            chkArchiveInactiveProjects.Checked = .archiveInactiveProjects

            txtIndexingServer.Text = .indexingServer
            txtIndexingCatalog.Text = .indexingCatalog
            txtIndexingPath.Text = .indexingPath
        End With
        inBindForm = False
        ' The freshly bound form matches config, so it starts clean.
        clearDirty()
    End Sub

    ''' <summary>
    ''' Runs on load and after every tracked edit. It removes the Search, Convert and Rename Project
    ''' tab pages, then derives enabled and visible states from the current control values rather
    ''' than from config.
    ''' </summary>
    Private Sub setControls()
        tabMain.TabPages.Remove(tabSearch)
        tabMain.TabPages.Remove(tabConvert)
        tabMain.TabPages.Remove(tabRenameProject)
        With config
            ' The update-check box is visible only while the sub-folder path box is empty.
            chkCheckForUpdates.Visible = txtSubFolderPath.Text.Length = 0

            If txtSubFolderPath.Text.Length > 0 Then chkCheckForUpdates.Checked = False

            txtAttPath.Enabled = Not chkUseDefaultAttPath.Checked
            btnAttPathBrowse.Enabled = Not chkUseDefaultAttPath.Checked

            txtReviewPath.Enabled = Not chkUseDefaultReviewPath.Checked
            btnReviewPathBrowse.Enabled = Not chkUseDefaultReviewPath.Checked

            txtArchivePath.Enabled = Not chkUseDefaultArchivePath.Checked
            btnArchivePathBrowse.Enabled = Not chkUseDefaultArchivePath.Checked

            ' SelectedItem is an Object, so this is a late-bound comparison. A Nothing selection
            ' compares as an empty string and hides the format controls. Because of Option Compare
            ' Text, a differently cased item text would still match.
            cboClientFormat.Visible = (cboClientFolder.SelectedItem = "Client ID and Name")
            lblClientFormat.Visible = (cboClientFolder.SelectedItem = "Client ID and Name")

            cboProjectFormat.Visible = (cboProjectFolder.SelectedItem = "Project Number and Name")
            lblProjectFormat.Visible = (cboProjectFolder.SelectedItem = "Project Number and Name")
        End With
    End Sub

    ''' <summary>
    ''' Shares the one folder browser fbWebSite among all path boxes. On Cancel the box is left
    ''' unchanged. On OK, setting Text raises TextChanged, which marks the form dirty when that box
    ''' is tracked.
    ''' </summary>
    Private Sub setPath(control As TextBox)
        If (fbWebSite.ShowDialog() = DialogResult.OK) Then
            control.Text = fbWebSite.SelectedPath
        End If
    End Sub

    ''' <summary>
    ''' A single handler covers the listed text boxes, check boxes and combo boxes. txtFilePath also
    ''' has its own handler below, so a file-path edit runs both.
    ''' </summary>
    Private Sub textChangedHandler(sender As Object, e As EventArgs) Handles txtWebURL.TextChanged, _
                                                                             txtFilePath.TextChanged, _
                                                                             txtSubFolderPath.TextChanged, _
                                                                             txtLogPath.TextChanged, _
                                                                             txtTempPath.TextChanged, _
                                                                             txtAttPath.TextChanged, _
                                                                             txtReviewPath.TextChanged, _
                                                                             txtArchivePath.TextChanged, _
                                                                             chkCheckForUpdates.CheckedChanged, _
                                                                             chkUseDefaultAttPath.CheckedChanged, _
                                                                             chkUseDefaultReviewPath.CheckedChanged, _
                                                                             chkUseDefaultArchivePath.CheckedChanged, _
                                                                             txtWebDBServer.TextChanged, _
                                                                             txtIndexingServer.TextChanged, _
                                                                             txtIndexingPath.TextChanged, _
                                                                             txtIndexingCatalog.TextChanged, _
                                                                             txtWebDBDatabase.TextChanged, _
                                                                             txtWebDBUserID.TextChanged, _
                                                                             txtWebDBPassword.TextChanged, _
                                                                             cboClientFolder.TextChanged, _
                                                                             cboClientFormat.TextChanged, _
                                                                             cboProjectFolder.TextChanged, _
                                                                             cboProjectFormat.TextChanged


        If Not inBindForm Then
            setDirty()
            setControls()
        End If
    End Sub

    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        save()
    End Sub

    ''' <summary>
    ''' Returns False only when validation fails, leaving config untouched. Once validation passes
    ''' it returns True even if saveConfig then reports failure. Callers pass False to suppress the
    ''' success box when they save before a test or a run.
    ''' </summary>
    Private Function save(Optional ByVal showSaveCompleteMsg As Boolean = True) As Boolean
        If Not validateForm() Then
            showErrors()
            Return False
        Else
            ' At this point there are no errors, so this call can only show collected warnings, or
            ' nothing.
            showErrors()
            With config
                .webURL = txtWebURL.Text
                .subFolderPath = txtSubFolderPath.Text
                .checkForUpdates = chkCheckForUpdates.Checked

                .webDBServer = txtWebDBServer.Text
                .webDBDatabase = txtWebDBDatabase.Text
                .webDBUserID = txtWebDBUserID.Text
                .webDBPassword = txtWebDBPassword.Text
                .webDBEncryptConnectionString = chkDBEncryptConnectionString.Checked

                .filePath = txtFilePath.Text
                .logPath = txtLogPath.Text
                .tempPath = txtTempPath.Text

                .useDefaultAttPath = chkUseDefaultAttPath.Checked
                .attPath = txtAttPath.Text

                .useDefaultReviewPath = chkUseDefaultReviewPath.Checked
                .reviewPath = txtReviewPath.Text

                .useDefaultArchivePath = chkUseDefaultArchivePath.Checked
                .archivePath = txtArchivePath.Text

                .useCompanyKey = chkUseCompanyKey.Checked

                .clientFolder = cboClientFolder.SelectedItem
                .clientFormat = cboClientFormat.SelectedItem
                .projectFolder = cboProjectFolder.SelectedItem
                .projectFormat = cboProjectFormat.SelectedItem

                ' A blank company key box is turned into 0L through OverrideBlank. The activate
                ' buttons treat 0 as meaning every company on the server.
                .companyKey = u.OverrideBlank(txtCompanyKey.Text, 0L, "")

                .moveFiles = chkMoveFiles.Checked

                .oldDAPath = txtOldDAPath.Text
                .includeInactiveProjects = chkIncludeInactiveProjects.Checked
                .archiveInactiveProjects = chkArchiveInactiveProjects.Checked

                .indexingServer = txtIndexingServer.Text
                .indexingCatalog = txtIndexingCatalog.Text
                .indexingPath = txtIndexingPath.Text

                ' The runs and Test Connection use the connection settings just typed.
                DORLEMEX.connect()

                ' The dirty flag is cleared only when saveConfig reports success; on failure the
                ' form stays dirty.
                If (.saveConfig()) Then
                    clearDirty()
                    If showSaveCompleteMsg Then
                        Common.showMsgBox("Configuration saved successfully", MsgBoxStyle.OkOnly, "WebDAV Configuration")
                    End If
                Else
                    Common.showMsgBox("Error saving configuration", MsgBoxStyle.Exclamation, "WebDAV Configuration")
                End If
            End With
            Return True
        End If
    End Function


    Private Sub clearErrors()
        alErrors.Clear()
    End Sub

    Private Sub appendError(msg As String)
        alErrors.Add(msg)
    End Sub

    Private Sub clearWarnings()
        alWarnings.Clear()
    End Sub

    Private Sub appendWarning(msg As String)
        alWarnings.Add(msg)
    End Sub

    ''' <summary>
    ''' Errors take precedence over warnings. When both lists are empty, no message box appears.
    ''' </summary>
    Private Sub showErrors()
        If (alErrors.Count > 0) Then
            Common.showMsgBox(Join(alErrors.ToArray(), vbCrLf), MsgBoxStyle.Exclamation, "Configuration Errors")
        ElseIf (alWarnings.Count > 0) Then
            Common.showMsgBox(Join(alWarnings.ToArray(), vbCrLf), MsgBoxStyle.Information, "Configuration Warnings")
        End If
    End Sub

    ''' <summary>
    ''' Clears both lists, then checks the fields, appending an error for each missing required
    ''' value and a warning when the update check is off. It can also uncheck chkCheckForUpdates,
    ''' which raises CheckedChanged and marks the form dirty. Returns True when no errors were
    ''' collected.
    ''' </summary>
    Private Function validateForm() As Boolean
        clearErrors()
        clearWarnings()
        Dim hasURL As Boolean = False
        If (txtWebURL.Text.Length > 0) Then
            hasURL = True
        Else
            ' A blank URL is an error only when Check for Updates is ticked. Otherwise the
            ' database connection below can satisfy the requirement.
            If chkCheckForUpdates.Checked Then
                appendError("You must have a valid URL to the website in order to check for updates")
            End If
        End If

        If (txtSubFolderPath.Text.Length > 0) Then
            chkCheckForUpdates.Checked = False
        End If

        ' hasURL is reused to mean the site is reachable somehow. The server, database and user ID
        ' must all be non-empty; the password is not checked. For example, server "S", database
        ' "D" and a blank user ID leave hasURL False when the URL is also blank, producing the
        ' error below.
        If ((txtWebDBServer.Text.Length > 0) And (txtWebDBDatabase.Text.Length > 0) And (txtWebDBUserID.Text.Length > 0)) Then
            hasURL = True
        End If

        If Not hasURL Then
            appendError("You must have either a URL to the website or a valid database connection")
        End If

        ' The warning applies only to non-sub-folder installs with the update check off.
        If txtSubFolderPath.Text.Length = 0 Then
            If Not chkCheckForUpdates.Checked Then
                appendWarning("It is highly recommended that you select ""Check for Updates"" in order to keep your WebDAV Server up to date with the Evrebex application")
            End If
        End If

        If txtFilePath.Text.Length = 0 Then
            appendError("File Storage Path is required")
        End If

        If txtLogPath.Text.Length = 0 Then
            appendError("Log Path is required")
        End If

        If txtTempPath.Text.Length = 0 Then
            appendError("Temp Path is required")
        End If

        ' Each custom path is required only when its "use default" box is unticked, because the
        ' default path is derived from the file storage path.
        If Not chkUseDefaultAttPath.Checked Then
            If txtAttPath.Text.Length = 0 Then
                appendError("Attachments Path is required")
            End If
        End If

        If Not chkUseDefaultReviewPath.Checked Then
            If txtReviewPath.Text.Length = 0 Then
                appendError("Review Files Path is required")
            End If
        End If

        If Not chkUseDefaultArchivePath.Checked Then
            If txtArchivePath.Text.Length = 0 Then
                appendError("Archive Files Path is required")
            End If
        End If

        Return (alErrors.Count = 0)
    End Function

    ''' <summary>
    ''' If the form is dirty and the user answers Yes but validation fails, the window stays open.
    ''' Answering No closes the window and discards the edits.
    ''' </summary>
    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        If isDirty Then
            If Common.showMsgBox("You have configuration changes that have not been saved." + vbCrLf + "Do you want to save changes before closing?", MsgBoxStyle.YesNo, "WebDAV Configuration") = MsgBoxResult.Yes Then
                If Not save() Then Exit Sub
            End If
        End If
        Me.Close()
    End Sub

    Private Sub btnFilePathBrowse_Click(sender As Object, e As EventArgs) Handles btnFilePathBrowse.Click
        setPath(txtFilePath)
    End Sub

    Private Sub btnLogPathBrowse_Click(sender As Object, e As EventArgs) Handles btnLogPathBrowse.Click
        setPath(txtLogPath)
    End Sub

    Private Sub btnTempPathBrowse_Click(sender As Object, e As EventArgs) Handles btnTempPathBrowse.Click
        setPath(txtTempPath)
    End Sub

    Private Sub btnAttPathBrowse_Click(sender As Object, e As EventArgs) Handles btnAttPathBrowse.Click
        setPath(txtAttPath)
    End Sub

    Private Sub btnReviewPathBrowse_Click(sender As Object, e As EventArgs) Handles btnReviewPathBrowse.Click
        setPath(txtReviewPath)
    End Sub

    ''' <summary>
    ''' Keeps the derived paths following the file storage path as it is edited. Log and temp paths
    ''' are rebuilt only when empty or still equal to the value derived from the previous path kept
    ''' in Tag, so a custom log or temp path survives. Paths whose default box is ticked are always
    ''' rebuilt.
    ''' </summary>
    Private Sub txtFilePath_TextChanged(sender As Object, e As EventArgs) Handles txtFilePath.TextChanged
        If Not inBindForm Then
            If (txtFilePath.Text <> txtFilePath.Tag) Then
                ' For example, if the log box still holds the old path's derived value plus "log",
                ' it is replaced with the new path's value plus "log". A log path pointing
                ' elsewhere is left alone.
                If ((txtLogPath.Text.Length = 0) Or (txtLogPath.Text = u.EndsWith(txtFilePath.Tag, "\") + "log")) Then txtLogPath.Text = u.EndsWith(txtFilePath.Text, "\") + "log"
                If ((txtTempPath.Text.Length = 0) Or (txtTempPath.Text = u.EndsWith(txtFilePath.Tag, "\") + "temp")) Then txtTempPath.Text = u.EndsWith(txtFilePath.Text, "\") + "temp"
                If chkUseDefaultAttPath.Checked Then txtAttPath.Text = u.EndsWith(txtFilePath.Text, "\") + "attachments"
                If chkUseDefaultReviewPath.Checked Then txtReviewPath.Text = u.EndsWith(txtFilePath.Text, "\") + "reviews"
                If chkUseDefaultArchivePath.Checked Then txtArchivePath.Text = u.EndsWith(txtFilePath.Text, "\")
                ' Tag moves forward on every accepted change, so each keystroke is compared with
                ' the previous text rather than with the value loaded from config.
                txtFilePath.Tag = txtFilePath.Text
            End If
        End If
    End Sub

    ''' <summary>
    ''' Saves first so the test uses the settings just typed. The string returned by
    ''' testDBConnection is shown as is, whether it reports success or failure.
    ''' </summary>
    Private Sub btnTestWebDb_Click(sender As Object, e As EventArgs) Handles btnTestWebDb.Click
        If (save(False)) Then
            Common.showMsgBox(config.testDBConnection(), MsgBoxStyle.OkOnly, "WebDAV Configuration")
        End If
    End Sub

    ''' <summary>
    ''' The test goes through DORLEMEX, which was built from config, so the form is saved first. An
    ''' empty string from testConnection means success.
    ''' </summary>
    Private Sub btnTestWebURL_Click(sender As Object, e As EventArgs) Handles btnTestWebURL.Click
        If (save(False)) Then
            Dim err As String = DORLEMEX.testConnection()
            If (err.Length = 0) Then
                Common.showMsgBox("Connection to Website URL is successful", MsgBoxStyle.OkOnly, "WebDAV Configuration")
            Else
                Common.showMsgBox("Unable to connect to the Website URL: " + err, MsgBoxStyle.Exclamation, "WebDAV Configuration")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Acts as a start/stop toggle. It is refused while a verify run is active; during a conversion
    ''' it stops the run. Otherwise it saves and starts a conversion, then reports the totals.
    ''' </summary>
    Private Sub btnBeginConversion_Click(sender As Object, e As EventArgs) Handles btnBeginConversion.Click
        With conversion
            If .inVerify Then
                Common.showMsgBox("Please wait until the Verify Folder and File Names process is complete", MsgBoxStyle.OkOnly, "WebDAV Configuration")
            Else
                If .inConversion Then
                    'STOP THE CONVERSION
                    .stopConversion()
                    'TOGGLE THE BUTTON
                    btnBeginConversion.Text = "Begin Conversion"
                Else
                    ' Answering No cancels the start. When the form is not dirty, the save below
                    ' still runs silently, so validation is always enforced before a run.
                    If Me.isDirty Then
                        If Common.showMsgBox("There have been changes to the configuration settings. These must be saved before running the conversion. Would you like to save them now?", MsgBoxStyle.YesNo, "WebDAV Configuration") = MsgBoxResult.No Then
                            Exit Sub
                        End If
                    End If
                    If Not save(False) Then Exit Sub 'SAVE THE CONFIG WITHOUT PROMPTING THAT IT SAVED CORRECTLY
                    'START THE CONVERSION
                    btnBeginConversion.Text = "Stop Conversion"
                    .startConversion()
                    'TOGGLE THE BUTTON
                    btnBeginConversion.Text = "Begin Conversion"
                    ' The totals are read from conversion after startConversion returns.
                    Common.showMsgBox("Conversion complete" + vbCrLf + vbCrLf _
                                      + "Totals:" + vbCrLf _
                                      + "Companies: " + .totalCompanies.ToString() + vbCrLf _
                                      + "Folders: " + .totalFolders.ToString() + vbCrLf _
                                      + "Security: " + .totalSecurity.ToString() + vbCrLf _
                                      + "Files: " + .totalFiles.ToString() + vbCrLf _
                                      + "Attachments: " + .totalAttachments.ToString(), MsgBoxStyle.OkOnly, "WebDAV Configuration")

                End If
            End If
        End With
    End Sub

    ''' <summary>
    ''' Updates the label pair and progress bar for one kind of item. Maximum is set before Value
    ''' because ProgressBar.Value throws ArgumentOutOfRangeException outside Minimum..Maximum. For
    ''' example, moving from a bar with Maximum 3 to count 5 of total 10 would fail if Value were
    ''' assigned first. A count above total still throws.
    ''' </summary>
    Private Sub setProgress(ByVal progType As Conversion.ProgressType, ByVal count As Integer, ByVal total As Integer)
        Select Case progType
            Case Conversion.ProgressType.COMPANY
                lblCompaniesCount.Text = count.ToString()
                lblCompaniesTotal.Text = total.ToString()
                prgCompanies.Maximum = total
                prgCompanies.Value = count
            Case Conversion.ProgressType.SECURITY
                lblSecurityCount.Text = count.ToString()
                lblSecurityTotal.Text = total.ToString()
                prgSecurity.Maximum = total
                prgSecurity.Value = count
            Case Conversion.ProgressType.FOLDER
                lblFoldersCount.Text = count.ToString()
                lblFoldersTotal.Text = total.ToString()
                prgFolders.Maximum = total
                prgFolders.Value = count
            Case Conversion.ProgressType.FILE
                lblFilesCount.Text = count.ToString()
                lblFilesTotal.Text = total.ToString()
                prgFiles.Maximum = total
                prgFiles.Value = count
            Case Conversion.ProgressType.ATTACHMENT
                lblAttachmentsCount.Text = count.ToString()
                lblAttachmentsTotal.Text = total.ToString()
                prgAttachments.Maximum = total
                prgAttachments.Value = count
        End Select
        ' Processes pending window messages, so the counts repaint and button clicks are handled
        ' while the run continues.
        Application.DoEvents()

    End Sub

    ''' <summary>
    ''' Each error raised by the conversion is shown in its own OK-only box.
    ''' </summary>
    Private Sub conversion_ErrorEvent(msg As String) Handles conversion.ErrorEvent
        Common.showMsgBox(msg, MsgBoxStyle.OkOnly, "WebDAV Configuration")
    End Sub

    Private Sub conversion_Progress(progType As Conversion.ProgressType, count As Integer, total As Integer) Handles conversion.Progress
        setProgress(progType, count, total)
    End Sub

    ''' <summary>
    ''' Shows the path currently being checked and pumps messages, like setProgress, so the label
    ''' repaints during a verify run.
    ''' </summary>
    Private Sub conversion_VerifyProgress(path As String) Handles conversion.VerifyProgress
        lblVerifyNames.Text = path
        Application.DoEvents()
    End Sub
    Private Sub btnOldDAPathBrowse_Click(sender As Object, e As EventArgs) Handles btnOldDAPathBrowse.Click
        setPath(txtOldDAPath)
    End Sub

    ''' <summary>
    ''' A company key of 0, which is what a blank box becomes, asks to activate every company on the
    ''' server. Any other value targets that one key. The completion box appears only when activate
    ''' returns True.
    ''' </summary>
    Private Sub btnActivate_Click(sender As Object, e As EventArgs) Handles btnActivate.Click
        Dim companyKey As Long = u.OverrideBlank(txtCompanyKey.Text, 0L, "")
        If companyKey = 0 Then
            If Common.showMsgBox("Are you sure you want to activate WebDAV for every company on this server?", MsgBoxStyle.YesNo, "WebDAV Configuration") = MsgBoxResult.No Then
                Exit Sub
            End If
        Else
            If Common.showMsgBox("Are you sure you want to activate WebDAV for CompanyKey " & companyKey & "?", MsgBoxStyle.YesNo, "WebDAV Configuration") = MsgBoxResult.No Then
                Exit Sub
            End If
        End If
        If conversion.activate(True, companyKey) Then
            Common.showMsgBox("Activation complete", MsgBoxStyle.OkOnly, "WebDAV Configuration")
        End If
    End Sub

    ''' <summary>
    ''' Mirrors btnActivate_Click but passes False to activate, with the same 0-means-every-company
    ''' rule.
    ''' </summary>
    Private Sub btnDeActivate_Click(sender As Object, e As EventArgs) Handles btnDeActivate.Click
        Dim companyKey As Long = u.OverrideBlank(txtCompanyKey.Text, 0L, "")
        If companyKey = 0 Then
            If Common.showMsgBox("Are you sure you want to de-activate WebDAV for every company on this server?", MsgBoxStyle.YesNo, "WebDAV Configuration") = MsgBoxResult.No Then
                Exit Sub
            End If
        Else
            If Common.showMsgBox("Are you sure you want to de-activate WebDAV for CompanyKey " & companyKey & "?", MsgBoxStyle.YesNo, "WebDAV Configuration") = MsgBoxResult.No Then
                Exit Sub
            End If
        End If
        If conversion.activate(False, companyKey) Then
            Common.showMsgBox("De-activation complete", MsgBoxStyle.OkOnly, "WebDAV Configuration")
        End If
    End Sub


    Private Sub btnSubFolderPathBrowse_Click(sender As Object, e As EventArgs) Handles btnSubFolderPathBrowse.Click
        setPath(txtSubFolderPath)
    End Sub

    Private Sub btnArchivePathBrowse_Click(sender As Object, e As EventArgs) Handles btnArchivePathBrowse.Click
        setPath(txtArchivePath)
    End Sub

    ''' <summary>
    ''' Acts as a start/stop toggle like the conversion button. It is refused while a conversion
    ''' runs, and the form is saved before starting so verify reads the current settings.
    ''' </summary>
    Private Sub btnVerifyNames_Click(sender As Object, e As EventArgs) Handles btnVerifyNames.Click
        With conversion
            If .inConversion Then
                Common.showMsgBox("Please wait until the Conversion process is complete", MsgBoxStyle.OkOnly, "WebDAV Configuration")
            Else
                If .inVerify Then
                    'STOP THE VERIFY PROCESS
                    .stopVerify()
                    'TOGGLE THE BUTTON
                    btnVerifyNames.Text = "Verify Folder and File Names"
                Else
                    If Me.isDirty Then
                        If Common.showMsgBox("There have been changes to the configuration settings. These must be saved before running the conversion. Would you like to save them now?", MsgBoxStyle.YesNo, "WebDAV Configuration") = MsgBoxResult.No Then
                            Exit Sub
                        End If
                    End If
                    If Not save(False) Then Exit Sub 'SAVE THE CONFIG WITHOUT PROMPTING THAT IT SAVED CORRECTLY
                    'START THE VERIFY PROCESS
                    btnVerifyNames.Text = "Stop Verify Process"
                    .startVerify()
                    'TOGGLE THE BUTTON
                    btnVerifyNames.Text = "Verify Folder and File Names"
                    ' Clears the path left by the last VerifyProgress event once the run returns.
                    lblVerifyNames.Text = ""
                    Common.showMsgBox("Verify process complete.", MsgBoxStyle.OkOnly, "WebDAV Configuration")
                End If
            End If
        End With
    End Sub

    ''' <summary>
    ''' Acts as a start/stop toggle that checks only inConversion and inSetAttSize before starting.
    ''' It saves before starting, like the other runs.
    ''' </summary>
    Private Sub btnSetAttSize_Click(sender As Object, e As EventArgs) Handles btnSetAttSize.Click
        With conversion
            If .inConversion Then
                Common.showMsgBox("Please wait until the Conversion process is complete", MsgBoxStyle.OkOnly, "WebDAV Configuration")
            Else
                If .inSetAttSize Then
                    'STOP THE ATTACHMENT SIZE PROCESS
                    .stopSetAttSize()
                    'TOGGLE THE BUTTON
                    btnSetAttSize.Text = "Set Attachment Sizes"
                Else
                    If Me.isDirty Then
                        If Common.showMsgBox("There have been changes to the configuration settings. These must be saved before running the conversion. Would you like to save them now?", MsgBoxStyle.YesNo, "WebDAV Configuration") = MsgBoxResult.No Then
                            Exit Sub
                        End If
                    End If
                    If Not save(False) Then Exit Sub 'SAVE THE CONFIG WITHOUT PROMPTING THAT IT SAVED CORRECTLY
                    'START THE ATTACHMENT SIZE PROCESS
                    btnSetAttSize.Text = "Stop Attachment Sizes"
                    .startSetAttSize()
                    'TOGGLE THE BUTTON
                    btnSetAttSize.Text = "Set Attachment Sizes"
                    ' Clears the same label that the verify progress event writes to.
                    lblVerifyNames.Text = ""
                    Common.showMsgBox("Attachment size process complete.", MsgBoxStyle.OkOnly, "WebDAV Configuration")
                End If
            End If
        End With
    End Sub

#Region "RenameProjectFolders"
    ''' <summary>
    ''' Re-reads the rename tab's company key box on every access; a blank box gives 0.
    ''' </summary>
    Private ReadOnly Property renameCompanyKey() As Long
        Get
            Return u.OverrideBlank(txtRenameCompanyKey.Text, 0L, "")
        End Get
    End Property

    ''' <summary>
    ''' A key above 0 renames the Project folders of that one company. Zero or a negative key falls
    ''' to the "all companies" wording and is passed to renameProjectFolderToProjectNumName
    ''' unchanged. Unlike the run buttons, the form is not saved first.
    ''' </summary>
    Private Sub btnNumToNumName_Click(sender As Object, e As EventArgs) Handles btnNumToNumName.Click
        Dim confirmMsg As String = "Are you sure that you want to rename the Project folders"
        If renameCompanyKey > 0 Then
            confirmMsg &= " for CompanyKey " & renameCompanyKey.ToString & "?"
        Else
            confirmMsg &= " for all companies on this server?"
        End If
        If Common.showMsgBox(confirmMsg, MsgBoxStyle.YesNo, "WebDAV Configuration") = MsgBoxResult.Yes Then
            conversion.renameProjectFolderToProjectNumName(renameCompanyKey)
            MsgBox("Project folder rename is complete")
        End If
    End Sub


#End Region

End Class
