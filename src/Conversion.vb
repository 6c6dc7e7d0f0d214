' Moves each company's documents from the old path layout under oldDAPath into a new folder tree
' and reports every new folder, file, attachment and security entry back through DORLEMEX. It can
' then check folders and file names, fix attachment sizes, and rename project folders. Each public
' start method builds a company list (one from config or all from getCompanies), calls
' DORLEMEX.init per company, and runs its steps for that company, so DORLEMEX always works against
' the company last initialized. In a conversion, folders run first because files and security read
' the webDavPath values that folders produce, and verification and finalizeConversion follow.
' Totals, progress events and the in* flags are shared state, reset by the start methods and
' cleared by the stop methods. Option Compare Text makes every = and <> on strings, and every
' Select Case on strings, case-insensitive, but String.Replace, IndexOf and Split still match
' exactly.
Option Compare Text
Imports System.Text
Imports System.IO
Imports Newtonsoft.Json
Imports System.Web
Imports com.TheSilentGroup.Fluorine

Public Class Conversion
    ''' <summary>
    ''' Raised only from validate, through fireErrorEvent. All other failures in this class go to
    ''' Common.logMessage and do not raise this event.
    ''' </summary>
    Public Event ErrorEvent(msg As String)
    ''' <summary>
    ''' A call with count 0 announces a new total. Each later call carries the 1-based index of the
    ''' item about to be processed, so listeners see the count before that item's work is done.
    ''' </summary>
    Public Event Progress(progType As ProgressType, count As Integer, total As Integer)
    ''' <summary>
    ''' Carries free text rather than a bare path. Callers send file paths, "Full Project path: ..."
    ''' or "Attachment folder: ..." labels.
    ''' </summary>
    Public Event VerifyProgress(path As String)

    ''' <summary>
    ''' Chooses which running total setProgress increments when it reports an item.
    ''' </summary>
    Enum ProgressType
        SECURITY
        FOLDER
        FILE
        ATTACHMENT
        COMPANY
    End Enum

    ''' <summary>
    ''' Each flag is set by its start method and read between items, so the matching stop method
    ''' only takes effect at the next check. inConversion is checked inside the per-item loops, not
    ''' in the company loop. After a stop, the remaining companies still get init,
    ''' getConversionData, verifyFolders and finalizeConversion; only their per-item work is
    ''' skipped.
    ''' </summary>
    Public inConversion As Boolean = False
    Public inVerify As Boolean = False
    Public inSetAttSize As Boolean = False

    Private u As Utilities = New Utilities()

    Private config As Config
    Private DORLEMEX As DORLEMEXInterface

    ''' <summary>
    ''' Replaced for each company in startConversion and read by all four convert steps.
    ''' convertFolder writes webDavPath onto the Folder objects in it, and convertFile and
    ''' convertSecurityItem later read webDavPath from the Folder that convData.getFolder returns.
    ''' </summary>
    Private convData As ConversionData

    ''' <summary>
    ''' These count the items reported through setProgress with a count above zero, not the sizes of
    ''' the collections. A stopped run therefore leaves them at the number of items actually
    ''' started.
    ''' </summary>
    Private _totalCompanies As Integer
    Private _totalSecurity As Integer
    Private _totalFolders As Integer
    Private _totalFiles As Integer
    Private _totalAttachments As Integer

    Public ReadOnly Property totalCompanies() As Integer
        Get
            Return _totalCompanies
        End Get
    End Property

    Public ReadOnly Property totalSecurity() As Integer
        Get
            Return _totalSecurity
        End Get
    End Property

    Public ReadOnly Property totalFolders() As Integer
        Get
            Return _totalFolders
        End Get
    End Property

    Public ReadOnly Property totalFiles() As Integer
        Get
            Return _totalFiles
        End Get
    End Property

    Public ReadOnly Property totalAttachments() As Integer
        Get
            Return _totalAttachments
        End Get
    End Property

    ''' <summary>
    ''' DORLEMEX is re-initialized per company during each job, so its company context changes as
    ''' jobs run.
    ''' </summary>
    Public Sub New(config As Config, DORLEMEX As DORLEMEXInterface)
        ' Only keeps the two references. No company is selected until a start method calls
        ' DORLEMEX.init.
        Me.config = config
        Me.DORLEMEX = DORLEMEX
    End Sub

    ''' <summary>
    ''' Compares the lowercased input with a fixed literal, so case is ignored. Cancelling the
    ''' InputBox returns an empty string, which fails the check and returns False.
    ''' </summary>
    Private Function allCompanyPW() As Boolean
        Dim pw As String
        pw = InputBox("Enter password", "WebDAV Configuration")
        If pw.ToLower = "password_placeholder" Then
            'Good password
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Validation failure returns before inConversion is set, so the flags and totals from the last
    ''' run stay as they were.
    ''' </summary>
    Public Sub startConversion()
        Dim companies As ArrayList
        Dim company As ASObject
        Dim companyKey As Long
        Dim companyArray As Array

        Common.logMessage("Beginning Conversion")

        If validate() = False Then
            Common.logMessage("Conversion validation failed")
            Return
        Else
            Common.logMessage("Conversion validation succeeded")
        End If
        ' Set before the company loop because every per-item loop in the convert steps does its
        ' work only while this is True.
        inConversion = True

        'Set counts to zero here because setProgress will increment these values
        _totalCompanies = 0
        _totalFolders = 0
        _totalSecurity = 0
        _totalFiles = 0
        _totalAttachments = 0

        ' A single company gets a one-item list with the same "CompanyKey" shape that getCompanies
        ' items have, so one loop serves both cases. This path asks for no password.
        If config.companyKey > 0 Then
            'Otherwise, they are converting only one company.
            companies = New ArrayList
            company = New ASObject
            company.item("CompanyKey") = config.companyKey
            companies.Add(company)

        Else
            'All companies
            If allCompanyPW() = False Then
                Common.showMsgBox("Invalid password", MsgBoxStyle.OkOnly, "WebDAV Configuration")
                inConversion = False
                Return
            End If
            ' DORLEMEX.init is called before getCompanies, and again per company inside the loop,
            ' so calls in the loop act on that company.
            DORLEMEX.init(-318)
            companyArray = DORLEMEX.getCompanies(0)
            ' The If operator evaluates only one branch, so a Nothing result leaves companies as
            ' Nothing and skips the loop and updateLinks, instead of passing Nothing to the
            ' ArrayList constructor.
            companies = If(companyArray Is Nothing, Nothing, New ArrayList(companyArray))
        End If
        If companies Is Nothing = False Then
            Dim total As Integer = companies.Count
            Common.logMessage("Company count: " & total.ToString)
            ' Count 0 only publishes the total; no company has been counted yet.
            setProgress(ProgressType.COMPANY, 0, total)
            Dim count As Integer = 0
            For Each company In companies
                ' Nothing entries are skipped, but count still advances for them below, so company
                ' progress always reaches total.
                If company Is Nothing = False Then
                    companyKey = u.OverrideBlank(company.item("CompanyKey"), 0, "")
                    Common.logMessage("CompanyKey: " & companyKey.ToString)

                    'Initialize for this company
                    DORLEMEX.init(companyKey)

                    'Call the web service to get only the data required from
                    'the DB. This will save some time. Then, getFolder and 
                    '.folders will be used once the conversion on the DA
                    'feature begins.
                    convData = DORLEMEX.getConversionData

                    Common.logMessage("getConversionData completed")

                    'Call the different conversion functions (folders, 
                    'security, files and attachments).
                    'For now, invoke the web method in each conversion function.
                    'This is because I want the web call (CFC) to occur after
                    'the folders are set up.
                    convertFolders()
                    convertSecurity()
                    convertFiles()
                    convertAttachments()

                    'Lastly, perform the verification. I decided to the verification here because first
                    'we want the folders moved around before we attempt to rename the project folders or
                    'the client folders. The moving of Clients/Projects to the active or archive folder
                    'will hopefully allow the rename commands to work the first time - See verifyClientFolders
                    verifyFolders()

                    ' Runs after verifyFolders, so it sees the folder renames that verification
                    ' made.
                    finalizeConversion()
                End If
                ' Incremented outside the Nothing check, so every list entry moves progress one
                ' step and _totalCompanies ends equal to the list size.
                count += 1
                setProgress(ProgressType.COMPANY, count, total)
            Next
            ' Called once after all companies, not per company. DORLEMEX is still initialized for
            ' the last company in the list when this runs.
            updateLinks()
        End If

        inConversion = False
    End Sub

    ''' <summary>
    ''' A companyKey of 0 means all companies. That is allowed only when useCompanyKey is set and
    ''' the user answers Yes; answering No returns False without raising ErrorEvent. A negative
    ''' companyKey skips these checks, but startConversion still treats it as all companies and asks
    ''' for the password.
    ''' </summary>
    Private Function validate() As Boolean
        With config
            If .companyKey = 0 Then
                If .useCompanyKey = False Then
                    fireErrorEvent("You did not specify a CompanyKey to convert, and you have not selected the ""Multiple Companies on this WebDAV server"" checkbox on the Configuration tab. You must select this checkbox in order to convert more than one company")
                    Return False
                Else
                    If Common.showMsgBox("Are you sure that you want to convert all companies on this server?", MsgBoxStyle.YesNo, "WebDAV Configuration") = MsgBoxResult.No Then
                        Return False
                    End If
                End If
            End If
            If .oldDAPath.Length = 0 Then
                fireErrorEvent("The current Evrebex Digital Assets file path is required")
                Return False
            End If
        End With
        Return True
    End Function

    ''' <summary>
    ''' Any count above zero adds exactly one to the chosen total, whatever its value. For three
    ''' files, convertFiles calls this with (0,3), (1,3), (2,3) and (3,3), which raises four events
    ''' and adds 3 to _totalFiles.
    ''' </summary>
    Private Sub setProgress(progType As ProgressType, count As Integer, total As Integer)
        'count will be zero when setting the total
        If count > 0 Then
            Select Case progType
                Case ProgressType.COMPANY
                    _totalCompanies += 1
                Case ProgressType.SECURITY
                    _totalSecurity += 1
                Case ProgressType.FOLDER
                    _totalFolders += 1
                Case ProgressType.FILE
                    _totalFiles += 1
                Case ProgressType.ATTACHMENT
                    _totalAttachments += 1
            End Select
        End If
        ' RaiseEvent runs the handlers synchronously on the calling thread, so slow handlers slow
        ' the conversion loops down.
        RaiseEvent Progress(progType, count, total)
    End Sub

    Private Sub setVerifyProgress(path As String)
        RaiseEvent VerifyProgress(path)
    End Sub

    ''' <summary>
    ''' Only clears the flag. The item already running finishes, and each convert loop then skips
    ''' its remaining items.
    ''' </summary>
    Public Sub stopConversion()
        inConversion = False
    End Sub

    Private Sub fireErrorEvent(msg As String)
        RaiseEvent ErrorEvent(msg)
    End Sub

    ''' <summary>
    ''' Progress is raised before each attachment is handled. The Try only logs exceptions that
    ''' escape convertAttachment; any such exception ends the remaining attachments for this
    ''' company.
    ''' </summary>
    Private Sub convertAttachments()
        Dim length As Integer = convData.attachments.Length
        Common.logMessage("Attachment count: " & length.ToString)
        setProgress(ProgressType.ATTACHMENT, 0, length)
        Try
            For i As Integer = 0 To length - 1
                ' When stopped, the loop keeps going through its indexes but does nothing, so no
                ' later progress events are raised.
                If inConversion Then
                    'Copy each attachment
                    setProgress(ProgressType.ATTACHMENT, i + 1, length)
                    convertAttachment(convData.attachments(i))
                End If
            Next
        Catch ex As Exception
            Common.logMessage("Error in convertAttachments: " & ex.Message & "; Call Stack: " & ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Copies one attachment into a new folder, named with a timestamp, under the company's
    ''' attachment path and records that folder name with updateAttachment. A failed copy records an
    ''' empty name plus the error text. Items that already have a Path are skipped, so a second run
    ''' does not copy them again.
    ''' </summary>
    Private Sub convertAttachment(item As ASObject)
        Try
            Dim attKey As Long = u.OverrideBlank(item.item("AttachmentKey"), 0, "")
            Common.logMessage("Beginning conversion of AttachmentKey: " & attKey.ToString)
            If u.OverrideBlank(item.item("Path")).Length > 0 Then
                'File already converted
                Common.logMessage("Path = " & u.OverrideBlank(item.item("Path")) & ". This has already been converted.")
                Return
            End If
            'attach directly to the folder for these
            Dim entity As String = u.OverrideBlank(item.item("AssociatedEntity"))
            Dim entityKey As Long = u.OverrideBlank(item.item("EntityKey"), 0, "")
            Dim fileName As String = u.OverrideBlank(item.item("FileName"))

            ' The name is the entity and key followed by year, month, day, hour, minute, second
            ' and millisecond, joined by underscores and not zero-padded. Entity "Project" with
            ' key 42 gives "Project_42_" followed by the date and time parts.
            Dim folderName As String = _
                entity & "_" & _
                entityKey & "_" & _
                Now.Year.ToString & "_" & _
                Now.Month.ToString & "_" & _
                Now.Day.ToString & "_" & _
                Now.Hour.ToString & "_" & _
                Now.Minute & "_" & _
                Now.Second & "_" & _
                Now.Millisecond.ToString
            ' Keyed by DORLEMEX.companyKey, which is the company most recently passed to init in
            ' startConversion.
            Dim attachmentPath As String = config.getAttachmentPath(DORLEMEX.companyKey)
            Dim folderPath As String = u.EndsWith(attachmentPath, "\") & folderName
            Common.logMessage("AttachmentKey: " & attKey.ToString & "; Entity: " & entity & "; EntityKey:" & entityKey.ToString & "; WebDavPath: " & folderPath)
            ' When this check is False nothing is copied and updateAttachment is not called. Path
            ' stays empty, so the attachment is tried again on a later run.
            If u.FolderExists(folderPath, True) Then
                Try
                    Dim filePath As String = u.EndsWith(folderPath, "\") & fileName
                    Dim pathExt As String = ""
                    ' The extension runs from the last dot to the end and keeps the dot.
                    ' "plan.v2.pdf" gives ".pdf", "plan" gives "", and "plan." gives ".".
                    Dim index As Integer = fileName.LastIndexOf(".")
                    If index >= 0 AndAlso index < fileName.Length Then
                        pathExt = fileName.Substring(index)
                    End If
                    ' The old store names attachment files by their key, not by their file name.
                    ' Attachment 42 called "plan.pdf" in company 7 is read from a path ending in
                    ' "7\Attachments\42.pdf" and written under "plan.pdf".
                    Dim oldAttPath As String = u.EndsWith(config.oldDAPath, "\") & DORLEMEX.companyKey & "\Attachments\" & attKey.ToString & pathExt
                    Common.logMessage("Old Path: " & oldAttPath & "; New Path: " & filePath)
                    ' Always copies, even when config.moveFiles is set, and overwrites any file
                    ' already at the target. The source is left in place.
                    System.IO.File.Copy(oldAttPath, filePath, True)
                    ' Records only the new folder name. verifyAttachments later rebuilds the full
                    ' path from the attachments base plus this name.
                    DORLEMEX.updateAttachment(attKey, folderName, "")

                Catch ex As Exception
                    Common.logMessage("Unable to copy attachment: " & ex.Message)
                    ' An empty path plus the message marks the failure. Because Path stays blank,
                    ' a later run tries this attachment again.
                    DORLEMEX.updateAttachment(attKey, "", "Unable to copy attachment: " & ex.Message)
                End Try
            End If
        Catch ex As Exception
            Common.logMessage("Unable to convert attachment. Error: " & ex.Message)
        End Try
    End Sub

    Private Sub updateLinks()
        DORLEMEX.updateLinks()
    End Sub

    Private Sub finalizeConversion()
        Common.logMessage("Finalizing conversion for Company")
        DORLEMEX.finalizeConversion()
    End Sub

    ''' <summary>
    ''' Unlike convertAttachments there is no Try here. An exception from convertFile before its own
    ''' Try, for example inside getFolder, leaves this method and startConversion.
    ''' </summary>
    Private Sub convertFiles()
        Dim length As Integer = convData.files.Length
        Common.logMessage("File count: " & length.ToString)
        setProgress(ProgressType.FILE, 0, length)
        For i As Integer = 0 To length - 1
            If inConversion Then
                setProgress(ProgressType.FILE, i + 1, length)
                convertFile(convData.files(i))
            End If
        Next
    End Sub

    ''' <summary>
    ''' Skips files that already have a WebDavPath. An unknown FolderKey is reported to DORLEMEX
    ''' with an empty path. When the target folder check fails the method returns without reporting,
    ''' so the file is tried again later. The old and new paths use the same file name.
    ''' </summary>
    Private Sub convertFile(item As ASObject)
        If u.OverrideBlank(item.item("WebDavPath")).Length > 0 Then
            Common.logMessage("File already converted. WebDavPath: " & u.OverrideBlank(item.item("WebDavPath")))
            Return
        End If
        Dim fileKey As Long = u.OverrideBlank(item.item("FileKey"), 0, "")
        Dim folderKey As Long = u.OverrideBlank(item.Item("FolderKey"), 0, "")
        Dim folder As Folder = convData.getFolder(folderKey)
        Dim fileName As String = u.OverrideBlank(item.item("FileName"))
        If folder Is Nothing Then
            Common.logMessage("FileKey: " & fileKey.ToString & "; FolderKey associated with this file is invalid")
            DORLEMEX.updateFile(fileKey, "", "FolderKey associated with this file is invalid")
            Return
        End If
        Common.logMessage("FileKey: " & fileKey.ToString & "; FolderKey: " & folder.folderKey.ToString & "; webDavPath: " & folder.webDavPath)
        If u.FolderExists(folder.webDavPath, True) = False Then
            'Something went wrong - error should have already been reported
            Return
        End If
        Try
            Dim filePath As String = u.EndsWith(folder.webDavPath, "\") & fileName
            ' The old path is oldDAPath, then the company key, "\Files\", the folder's systemPath,
            ' and the file name. It matches the folder from which convertFolder copies revisions.
            Dim oldPath As String = u.EndsWith(config.oldDAPath, "\") & DORLEMEX.companyKey & "\Files\" & u.EndsWith(u.OverrideBlank(folder.systemPath), "\") & fileName
            Common.logMessage("Old Path: " & oldPath & "; New Path: " & filePath)
            ' File.Move throws IOException when the target already exists, while Copy with True
            ' overwrites. With moveFiles set, a leftover target file makes this file fail and be
            ' reported through the Catch.
            If config.moveFiles Then
                System.IO.File.Move(oldPath, filePath)
            Else
                System.IO.File.Copy(oldPath, filePath, True)
            End If

            ' Records the full new file path, not just a folder name as convertAttachment does.
            DORLEMEX.updateFile(fileKey, filePath, "")
        Catch ex As Exception
            Common.logMessage("Error copying file: " & ex.Message)
            DORLEMEX.updateFile(fileKey, "", "Unable to copy file: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' initSecurity runs after the loop even when the run was stopped part way, so the refresh
    ''' always follows whatever updates were sent.
    ''' </summary>
    Private Sub convertSecurity()
        Dim length As Integer = convData.security.Length
        Common.logMessage("Security count: " & length.ToString)
        setProgress(ProgressType.SECURITY, 0, length)
        For i As Integer = 0 To length - 1
            If inConversion Then
                setProgress(ProgressType.SECURITY, i + 1, length)
                convertSecurityItem(convData.security(i))
            End If
        Next
        DORLEMEX.initSecurity(False)      'Forces the update of the cache object
    End Sub

    ''' <summary>
    ''' Items with a WebDavSecurityKey above zero are skipped as already converted. An unknown
    ''' FolderKey is only logged and is not reported to DORLEMEX, so the item stays unconverted.
    ''' </summary>
    Private Sub convertSecurityItem(item As ASObject)
        If u.OverrideBlank(item.item("WebDavSecurityKey"), 0, "") > 0 Then
            Common.logMessage("SecurityItem already converted. WebDavSecurityKey: " & u.OverrideBlank(item.item("WebDavSecurityKey"), 0, "").ToString)
            Return
        End If
        Dim folderKey As Long = u.OverrideBlank(item.item("FolderKey"), 0, "")
        Dim folder As Folder = convData.getFolder(folderKey)
        If folder Is Nothing = False Then
            Dim entity As String = u.OverrideBlank(item.item("Entity"))
            Dim entityName As String = ""
            Dim entityKey As Long = u.OverrideBlank(item.item("EntityKey"), 0, "")
            ' Option Compare Text makes this match any casing of "SecurityGroup". Every other
            ' value, including a blank one, becomes "tUser".
            If entity = "SecurityGroup" Then
                entityName = "tSecurityGroup"
            Else
                entityName = "tUser"
            End If
            Common.logMessage("Converting Security Item. FolderKey: " & folder.folderKey.ToString & "; Entity: " & entityName & "; EntityKey: " & entityKey.ToString)
            ' The raw entity string and the chosen table name are both passed on. CShort throws
            ' for flag values outside the Short range, and that exception is not caught inside
            ' this method.
            DORLEMEX.updateSecurity(folder.folderKey, _
                               folder.projectKey, _
                               entity, _
                               entityName, _
                               entityKey, _
                               folder.webDavRelativePath, _
                               CShort(u.OverrideBlank(item.item("AllowAdd"), 0, "")), _
                               CShort(u.OverrideBlank(item.item("AllowDelete"), 0, "")), _
                               CShort(u.OverrideBlank(item.item("AllowAdd"), 0, "")), _
                               CShort(u.OverrideBlank(item.item("AllowRead"), 0, "")), _
                               CShort(u.OverrideBlank(item.item("AllowAddFile"), 0, "")), _
                               CShort(u.OverrideBlank(item.item("AllowChange"), 0, "")), _
                               CShort(u.OverrideBlank(item.item("AllowDelete"), 0, "")), _
                               CShort(u.OverrideBlank(item.item("AllowChange"), 0, "")))
        Else
            Common.logMessage("FolderKey: " & u.OverrideBlank(item.Item("FolderKey"), 0, "") & " not found")
        End If
    End Sub

    ''' <summary>
    ''' Must run before convertSecurity and convertFiles, which read the webDavPath that
    ''' convertFolder sets on each Folder.
    ''' </summary>
    Private Sub convertFolders()
        Dim length As Integer = convData.folders.Length
        Common.logMessage("Folder count: " & length.ToString)
        setProgress(ProgressType.FOLDER, 0, length)
        For i As Integer = 0 To length - 1
            If inConversion Then
                setProgress(ProgressType.FOLDER, i + 1, length)
                convertFolder(convData.folders(i))
            End If
        Next
    End Sub

    ''' <summary>
    ''' Builds the folder's new path from the company file path, the project path and the relative
    ''' path. If that folder check passes, it copies revision files from the old store, reports the
    ''' Folder, and archives inactive projects. A non-empty webDavPath marks a folder as done.
    ''' Inactive projects are skipped unless includeInactiveProjects is set, and skipped folders
    ''' keep an empty webDavPath.
    ''' </summary>
    Private Sub convertFolder(item As Folder)
        With item
            Common.logMessage("Converting FolderKey: " & .folderKey.ToString)
            If .webDavPath.Length > 0 Then
                'Already converted
                Common.logMessage("Already converted to: " & .webDavPath)
                Return
            End If
            Dim projPath As String

            If item.active = False Then
                If config.includeInactiveProjects = False Then
                    'Do not convert inactive projects
                    Common.logMessage("Project not active, and includeInactiveProjects is not checked")
                    Return
                End If
            End If

            ' Reads active, client and project fields from the Folder. The example at
            ' getProjectPath shows how the segments combine.
            projPath = getProjectPath(item.active, item.clientID, item.clientName, item.projectNumber, item.projectName)
            Common.logMessage("ProjectPath: " & projPath)

            'path is now the path from DA Base to this object
            .webDavPath = u.EndsWith(config.getFilePath(DORLEMEX.companyKey), "\")
            .webDavPath &= u.EndsWith(projPath, "\")
            ' The stored relative path uses forward slashes, so "Drawings/Rev A" becomes
            ' "Drawings\Rev A".
            .webDavPath &= item.webDavRelativePath.Replace("/", "\")
            Common.logMessage("WebDavPath: " & .webDavPath)
            'Check path for existence, if directory, copy files and set path
            If u.FolderExists(.webDavPath, True) Then
                'Added code to move over revision files
                Try
                    'Old DA Path
                    Dim daPath = u.EndsWith(config.oldDAPath, "\") & DORLEMEX.companyKey & "\Files\" & u.EndsWith(u.OverrideBlank(.systemPath), "\")
                    Dim revPath = u.EndsWith(daPath, "\") & "~Revisions"
                    Common.logMessage("Possible revision folder name: " & revPath)
                    ' Only the top level of ~Revisions is copied, with overwrite, into the new
                    ' folder itself. A failed copy ends the remaining revision copies, but the
                    ' DORLEMEX update below still runs.
                    If u.FolderExists(revPath) Then
                        'guaranteed to have at least one revision file. Otherwise, there wouldn't be a ~Revisions folder
                        Common.logMessage(revPath & " exists")
                        Dim di = New IO.DirectoryInfo(revPath)
                        Dim arrFI As IO.FileInfo() = di.GetFiles
                        For Each fi As IO.FileInfo In arrFI
                            Common.logMessage("Copying revision file: " & fi.Name)
                            System.IO.File.Copy(u.EndsWith(revPath, "\") & fi.Name, u.EndsWith(.webDavPath, "\") & fi.Name, True)

                        Next
                    End If
                Catch ex As Exception
                    Common.logMessage("Error copying revisions: " & ex.Message)
                End Try


                'move and rename files/rename folders
                Common.logMessage("Updating DORLEMEX for folder")
                ' Receives the whole Folder, including the webDavPath just built. It runs only
                ' when the folder check passed.
                DORLEMEX.updateFolderPath(item)
                ' Inactive folders get here only when includeInactiveProjects is set, so
                ' setProjectArchive is called only in that case.
                If item.active = False Then
                    DORLEMEX.setProjectArchive(item.projectKey)
                End If
            End If
        End With
    End Sub

    'Get the path of a project without the leading and trailing "\"
    'Need to convert the following:
    '   Active or Archive
    '   Client folder
    '   Project folder
    'The client name/id or Project number/name can be used independently.
    '   They will have either a "-", a " ", or " - " between them
    Private Function getProjectPath(active As Boolean, clientID As String, clientName As String, projectNumber As String, projectName As String) As String
        Dim path As String = ""
        If clientID.Length = 0 Then clientID = "None"
        If clientName.Length = 0 Then clientName = "No Client"
        With config
            'Active or Archive
            If .archiveInactiveProjects Then
                If active = False Then path = "archive\"
            End If
            ' When archiveInactiveProjects is off, inactive projects also go under "active".
            If path.Length = 0 Then path = "active\"
            'Client folder
            If .clientFolder <> "Not used" Then
                path &= clientID
                If .clientFolder = "Client ID and Name" Then
                    Select Case .clientFormat
                        Case "Client ID-Name"
                            path &= "-"
                        Case "Client ID Name"
                            path &= " "
                        Case "Client ID - Name"
                            path &= " - "
                    End Select
                    path &= clientName
                End If
                path &= "\"
            End If
            'Project folder
            path &= projectNumber
            ' Any other projectFolder value leaves the project folder as the number alone.
            If .projectFolder = "Project Number and Name" Then
                Select Case .projectFormat
                    Case "Project Number-Name"
                        path &= "-"
                    Case "Project Number Name"
                        path &= " "
                    Case "Project Number - Name"
                        path &= " - "
                End Select
                path &= projectName
            End If
        End With
        Return path
    End Function

    ''' <summary>
    ''' A companyKey of 0 means all companies and needs the password; a wrong password is the only
    ''' way this returns False. The 0 is passed on to DORLEMEX.activate unchanged, while init
    ''' receives the same value used before getCompanies in the start methods.
    ''' </summary>
    Public Function activate(setActive As Boolean, Optional companyKey As Long = 0) As Boolean
        If companyKey = 0 Then
            If allCompanyPW() = False Then
                Common.showMsgBox("Invalid Password", MsgBoxStyle.OkOnly, "WebDAV Configuration")
                Return False
            End If
        End If
        DORLEMEX.init(IIf(companyKey = 0, -318, companyKey))
        DORLEMEX.activate(setActive, companyKey)
        Common.logMessage(IIf(setActive, "Activate", "De-activate") & " for " & _
                          IIf(companyKey = 0, "all companies", "CompanyKey " & companyKey.ToString) & " complete.")
        Return True
    End Function

    ''' <summary>
    ''' The all-companies path here asks for no password. setAttSize raises no Progress events, so
    ''' the totals reset here stay at zero for this run.
    ''' </summary>
    Public Sub startSetAttSize()
        Dim count As Integer
        inSetAttSize = True
        _totalCompanies = 0
        _totalFolders = 0
        _totalFiles = 0 'Still increment this because this allows the total number of attachments to be tracked

        Dim item As ASObject
        Dim companyArray As Array
        Dim companies As ArrayList
        Common.logMessage("Beginning Set Attachment Size")
        If config.companyKey > 0 Then
            'Otherwise, they are converting only one company.
            companies = New ArrayList
            item = New ASObject
            item.item("CompanyKey") = config.companyKey
            companies.Add(item)

        Else
            'All companies
            DORLEMEX.init(-318)
            companyArray = DORLEMEX.getCompanies(1)
            companies = If(companyArray Is Nothing, Nothing, New ArrayList(companyArray))
        End If
        If companies Is Nothing = False Then
            count = 0
            For Each item In companies
                ' The stop flag is checked before each company, so stopSetAttSize lets the current
                ' company finish.
                If inSetAttSize = False Then
                    Exit For
                End If
                If item Is Nothing = False Then
                    Dim companyKey As Long = u.OverrideBlank(item.item("CompanyKey"), 0, "")
                    Common.logMessage("CompanyKey: " & companyKey.ToString)
                    DORLEMEX.init(companyKey)
                    setAttSize()
                End If
                count += 1
            Next
        End If
        Common.logMessage("Set Attachment Size complete")
        inSetAttSize = False
    End Sub

    ''' <summary>
    ''' For each subfolder of the company's "attachments" folder, reports each file's size with the
    ''' folder name and the dateAdded that AttachmentProperties gives for that name. When
    ''' DORLEMEX.setAttSize returns False, the file is deleted. Sizes are summed only for the
    ''' closing log line.
    ''' </summary>
    Private Sub setAttSize()
        Dim fileSize As Long
        Dim totalAttSize As Long
        Dim files() As String
        Dim attProps As AttachmentProperties
        Dim folderName As String
        Dim exists As Boolean

        Dim fi As FileInfo
        Dim di As DirectoryInfo
        Dim basePath As String = config.getFilePath(DORLEMEX.companyKey)
        Dim attPath As String = u.EndsWith(basePath, "\") & "attachments"
        Common.logMessage("Attachment base folder: " & attPath)
        If Directory.Exists(attPath) Then
            Dim folders() As String = Directory.GetDirectories(attPath)
            For Each folder As String In folders
                Try
                    'Each folder is an entity type/entityKey/date stamp.
                    Common.logMessage("-----------------------------------------------------------------------------------------------")
                    Common.logMessage("Attachment folder: " & folder)
                    setVerifyProgress("Attachment folder: " & folder)
                    files = Directory.GetFiles(folder)
                    di = New DirectoryInfo(folder)
                    Common.logMessage("File count in Folder: " & CStr(files.Length))
                    For count As Integer = 0 To files.Length - 1
                        fi = New FileInfo(files(count))
                        fileSize = fi.Length
                        totalAttSize += fileSize
                        folderName = di.Name

                        Common.logMessage("FolderName: " & folderName & ". Size: " & fileSize.ToString)
                        attProps = New AttachmentProperties(folderName)
                        exists = DORLEMEX.setAttSize(folderName, fileSize, attProps.dateAdded)
                        Common.logMessage("Attachment exists in DB: " & exists.ToString)
                        ' Directory.Delete without the recursive flag throws IOException while
                        ' files remain. In a folder of three unmatched files, the first two folder
                        ' deletes fail and are logged, and the folder is removed only after the
                        ' third file is deleted.
                        If exists = False Then
                            'Something is wrong. Delete everything
                            Try

                                Common.logMessage("Deleting file: " & fi.FullName)
                                File.Delete(fi.FullName)
                                Common.logMessage("Deleting folder: " & di.FullName)
                                Directory.Delete(di.FullName)
                            Catch ex As Exception
                                Common.logMessage("Error deleting folder " & di.FullName & ": " & ex.Message)
                            End Try
                        End If
                    Next
                Catch ex As Exception
                    ' An exception outside the inner Try, such as from GetFiles, skips the rest of
                    ' this folder only; the next folder is still processed.
                    Common.logMessage("Error in setAttSize: " & ex.Message)
                End Try
            Next
            Common.logMessage("Total Attachment file size: " & totalAttSize.ToString)
        Else
            Common.logMessage("Attachment base folder does not exist: " & attPath)
        End If


    End Sub

    Public Sub stopSetAttSize()
        inSetAttSize = False
    End Sub

    ''' <summary>
    ''' Runs verifyFolders then verifyAttachments for each company and checks the stop flag before
    ''' each one. No Progress events are raised here, so the reset totals stay at zero.
    ''' </summary>
    Public Sub startVerify()
        Dim item As ASObject
        Dim companyArray As Array
        Dim companies As ArrayList

        inVerify = True

        'Set counts to zero here because setProgress will increment these values
        _totalCompanies = 0
        _totalFolders = 0
        _totalFiles = 0

        Common.logMessage("Beginning Verify")

        If config.companyKey > 0 Then
            'Otherwise, they are converting only one company.
            companies = New ArrayList
            item = New ASObject
            item.item("CompanyKey") = config.companyKey
            companies.Add(item)

        Else
            'All companies
            DORLEMEX.init(-318)
            companyArray = DORLEMEX.getCompanies(1)
            companies = If(companyArray Is Nothing, Nothing, New ArrayList(companyArray))
        End If
        Dim companyKey As Long

        If companies Is Nothing = False Then
            For Each item In companies
                If inVerify = False Then
                    Exit For
                End If
                If item Is Nothing = False Then
                    companyKey = u.OverrideBlank(item.item("CompanyKey"), 0, "")
                    Common.logMessage("CompanyKey: " & companyKey.ToString)

                    'Initialize for this company
                    DORLEMEX.init(companyKey)
                    verifyFolders()
                    verifyAttachments()
                End If
            Next
        End If

        inVerify = False
    End Sub

    ''' <summary>
    ''' Renames stored attachment files whose names contain characters that safeFileName replaces,
    ''' and records each new name with updateAttachmentFileName. The file path is the attachments
    ''' base, then the stored Path folder name, then FileName. DORLEMEX is updated only after a
    ''' successful move, and failed moves are ignored.
    ''' </summary>
    Private Sub verifyAttachments()
        Dim basePath As String = config.getFilePath(DORLEMEX.companyKey)
        Dim attPath As String = u.EndsWith(basePath, "\") & "attachments"

        Dim attList As Array = DORLEMEX.getAttList()
        Dim obj As ASObject
        Dim fileName As String
        Dim safeFileName As String
        Dim childPath As String

        For count As Long = 0 To attList.Length - 1
            obj = attList(count)
            If obj Is Nothing = False Then
                fileName = u.OverrideBlank(obj.item("FileName"))
                safeFileName = Conversion.safeFileName(fileName)
                'Check if name needs to be changed
                If fileName.ToLower <> safeFileName.ToLower Then
                    'Rename!
                    childPath = u.EndsWith(attPath, "\") & u.OverrideBlank(obj.item("Path"))
                    Common.logMessage("About to rename: " & u.EndsWith(childPath, "\") & fileName)
                    Try

                        System.IO.File.Move(u.EndsWith(childPath, "\") & fileName, u.EndsWith(childPath, "\") & safeFileName)
                        DORLEMEX.updateAttachmentFileName(u.OverrideBlank(obj.item("AttachmentKey"), 0, ""), safeFileName)
                    Catch ex As Exception

                    End Try
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Runs once per root. With archiveInactiveProjects set it checks "active" and then "archive";
    ''' otherwise it checks "active" only, and the Return on the second pass ends the method.
    ''' </summary>
    Private Sub verifyFolders()
        'Verification consists of the following:
        ' 1) Make sure that folder/file names do not have WebDAV hazardous characters and remove.
        ' 2) If the "Client ID - Name" folders have been turned on, ensure that clientFormat has not
        '    changed. If it has changed, rename the client folders and all contained project folders.
        Dim basePath As String = config.getFilePath(DORLEMEX.companyKey)
        Dim folderPath As String = ""
        For currInactive As Int16 = 0 To 1
            Select Case config.archiveInactiveProjects
                Case True
                    Select Case currInactive
                        Case 0
                            folderPath = u.EndsWith(basePath, "\") & "active"
                        Case 1
                            folderPath = u.EndsWith(basePath, "\") & "archive"
                        Case Else
                            Return
                    End Select
                Case False
                    If currInactive > 0 Then
                        'only look at active
                        Return
                    End If
                    folderPath = u.EndsWith(basePath, "\") & "active"
            End Select

            ' With no client level, project folders sit directly under the root, so project
            ' checking starts there.
            If config.clientFolder = "Not used" Then
                'Begin with the project folder
                verifyProjectFolders(folderPath)
            Else
                'begin with the client folder
                verifyClientFolders(folderPath)
            End If
        Next

    End Sub

    ''' <summary>
    ''' For each client folder, splits the name into ID and name using the configured format, asks
    ''' DORLEMEX for safe names, and renames or merges the folder when they differ. It then checks
    ''' the project folders inside, whether or not the client was found or renamed.
    ''' </summary>
    Private Sub verifyClientFolders(folderParent As String)
        Dim clientName As String
        Dim clientID As String
        Dim client As ASObject
        Dim needsRename As Boolean
        Dim arrFolder() As String
        Dim newClientID As String
        Dim newClientName As String
        Dim newFolderName As String
        Dim clientPath As String

        Try
            Dim clientFolders() As String = Directory.GetDirectories(folderParent)
            For Each clientFolder As String In clientFolders
                ' GetDirectories returns full paths that start with folderParent. Dropping that
                ' length plus one separator leaves the bare name, so "base\active\C1 - Acme"
                ' becomes "C1 - Acme".
                If clientFolder.Length > folderParent.Length + 1 Then
                    clientFolder = clientFolder.Substring(folderParent.Length + 1)
                    clientID = ""
                    clientName = ""
                    clientPath = u.EndsWith(folderParent, "\") & clientFolder
                    needsRename = False
                    With config
                        If .clientFolder = "Client ID and Name" Then
                            'If the clientFormat has changed, handle client renaming here
                            Select Case .clientFormat
                                Case "Client ID-Name"
                                    ' Splits at the first separator only, so the name keeps any
                                    ' later ones. "C1 - North - East" in the " - " format gives ID
                                    ' "C1" and name "North - East". A name without the separator
                                    ' leaves clientID and clientName blank.
                                    arrFolder = clientFolder.Split(New Char() {"-"c}, 2)
                                Case "Client ID Name"
                                    arrFolder = clientFolder.Split(New Char() {" "c}, 2)
                                Case "Client ID - Name"
                                    Dim r As New Text.RegularExpressions.Regex(" - ")
                                    arrFolder = r.Split(clientFolder, 2)
                            End Select
                            If Not arrFolder Is Nothing Then
                                If arrFolder.Length >= 2 Then
                                    clientID = arrFolder(0)
                                    clientName = arrFolder(1)
                                End If
                            End If
                        Else
                            ' Without the name part the whole folder name is taken as the ID, and
                            ' clientName stays blank.
                            clientID = clientFolder
                        End If

                        'Use the clientID and clientName to find the appropriate client in the DB. If one is found:
                        '   Compare it to the clientID/clientName used for the folder name.
                        '       If different, rename accordingly.
                        '   Recurse into the appropriate project folders.
                        Common.logMessage("Requesting WebDAV safe names for ClientID: " & clientID)
                        ' The lookup uses only the parsed ID; the name parsed from the folder is
                        ' used only for the comparison below.
                        client = DORLEMEX.getSafeClientNames(clientID)
                        If Not client Is Nothing Then
                            newClientID = u.OverrideBlank(client.item("WebDavClientID"))
                            newClientName = u.OverrideBlank(client.item("WebDavCompanyName"))
                            Common.logMessage("WebDAV safe names for " & clientID & ": " & newClientID & ", " & newClientName)
                            'Only check to see if the ID or name have changed if specific values were returned from the web method
                            'Otherwise, if a blank value was returned for the ID and Name, the client folder will be renamed to nothing.
                            If newClientID.Length > 0 Then
                                If clientID.Trim.ToLower <> newClientID.Trim.ToLower Then
                                    Common.logMessage("Old client ID: " & clientID & "; New client ID: " & newClientID)
                                    needsRename = True
                                End If
                                If needsRename = False Then
                                    If .clientFolder = "Client ID and Name" Then
                                        If clientName.Trim.ToLower <> newClientName.Trim.ToLower Then
                                            Common.logMessage("Old client name: " & clientName & "; New client name: " & newClientName)
                                            needsRename = True
                                        End If
                                    End If
                                End If
                                ' needsRename is True when the ID or name differs from the safe
                                ' names, trimmed and compared case-insensitively.
                                If needsRename = True Then
                                    'client needs to be renamed
                                    newFolderName = newClientID
                                    If .clientFolder = "Client ID and Name" Then
                                        Select Case .clientFormat
                                            Case "Client ID-Name"
                                                newFolderName &= "-"
                                            Case "Client ID Name"
                                                newFolderName &= " "
                                            Case "Client ID - Name"
                                                newFolderName &= " - "
                                        End Select
                                        newFolderName &= newClientName
                                    End If
                                    If newFolderName.Length > 0 Then
                                        Try
                                            Dim oldFP As String = u.EndsWith(folderParent, "\") & clientFolder
                                            Dim newFP As String = u.EndsWith(folderParent, "\") & newFolderName
                                            'Code added in case the user has performed a manual verification and modified folders accordingly.
                                            If System.IO.Directory.Exists(newFP) Then
                                                Common.logMessage("New client folder already exists: " & newFP)
                                                Common.logMessage("About to copy over the contents of: " & oldFP & " to " & newFP)
                                                Try
                                                    Microsoft.VisualBasic.FileIO.FileSystem.CopyDirectory(oldFP, newFP)
                                                    Common.logMessage("Copy successful")
                                                Catch ex As Exception
                                                    Common.logMessage("Error copying folder: " & ex.Message)
                                                End Try
                                                Common.logMessage("About to rename old folder: " & oldFP & " to " & u.EndsWith(folderParent, "\") & "XXX_" & clientFolder)
                                                System.IO.Directory.Move(oldFP, u.EndsWith(folderParent, "\") & "XXX_" & clientFolder)

                                            Else
                                                Common.logMessage("About to rename:  " & oldFP & " to " & newFP)
                                                System.IO.Directory.Move(oldFP, newFP)
                                                Common.logMessage("Rename successful")
                                            End If
                                            ' Project verification then runs in the renamed or
                                            ' merged folder. If any step throws, clientPath keeps the
                                            ' old path.
                                            clientPath = newFP
                                        Catch ex As Exception
                                            Common.logMessage("Unable to rename: " & u.EndsWith(folderParent, "\") & clientFolder & " to " & u.EndsWith(folderParent, "\") & newFolderName & ". Message: " & ex.Message)
                                        End Try
                                    End If
                                End If
                            End If

                        Else
                            Common.logMessage("Client not found: " & clientID)
                        End If
                        'recurse into ProjectFolders
                        verifyProjectFolders(clientPath)
                    End With
                End If
            Next
        Catch ex As Exception
            ' Any exception here, including GetDirectories failing because the root folder is
            ' missing, ends the remaining client folders under this root.
            Common.logMessage("No Clients found for CompanyKey: " & DORLEMEX.companyKey & ". Error: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Follows verifyClientFolders for project folders but splits on every separator and rejoins
    ''' the extra parts into the name. After any rename it runs verifyProjectFiles on the project
    ''' folder.
    ''' </summary>
    Private Sub verifyProjectFolders(folderParent As String)
        Dim projectNumber As String
        Dim projectName As String
        Dim project As ASObject
        Dim needsRename As Boolean
        Dim arrFolder() As String
        Dim newProjectNumber As String
        Dim newProjectName As String
        Dim newFolderName As String
        Dim projectPath As String
        Try
            Dim projectFolders() As String = Directory.GetDirectories(folderParent)
            For Each projectFolder As String In projectFolders
                If projectFolder.Length > folderParent.Length + 1 Then
                    setVerifyProgress("Full Project path: " & projectFolder)
                    projectFolder = projectFolder.Substring(folderParent.Length + 1)
                    setVerifyProgress("Project Folder Name: " & projectFolder)
                    projectNumber = ""
                    projectName = ""
                    projectPath = u.EndsWith(folderParent, "\") & projectFolder
                    needsRename = False
                    With config
                        ' "Project Number Name" splits on every space, so "P100 Main Tower" gives
                        ' number "P100" and, after rejoining, name "Main Tower". A folder with no
                        ' separator gives fewer than two parts, leaving number and name blank.
                        If .projectFolder = "Project Number and Name" Then
                            Dim separator As String = " - "
                            Select Case .projectFormat
                                Case "Project Number-Name"
                                    separator = "-"
                                    arrFolder = projectFolder.Split("-"c)
                                Case "Project Number Name"
                                    separator = " "
                                    arrFolder = projectFolder.Split(" "c)
                                Case "Project Number - Name"
                                    Dim r As New Text.RegularExpressions.Regex(" - ")
                                    arrFolder = r.Split(projectFolder)
                            End Select
                            If Not arrFolder Is Nothing Then
                                If arrFolder.Length >= 2 Then
                                    projectNumber = arrFolder(0)
                                    projectName = arrFolder(1)
                                    ' Parts after the second are rejoined with the format's
                                    ' separator. "P100-Tower-East" in the "-" format gives number
                                    ' "P100" and name "Tower-East".
                                    If arrFolder.Length > 2 Then
                                        'Projects can contain hyphens in project names. Put them back together again.
                                        Common.logMessage("Project Name contains hyphen. Appending on the rest of the project name")
                                        For i As Integer = 2 To arrFolder.Length - 1
                                            projectName &= separator & arrFolder(i)
                                        Next
                                        Common.logMessage("Project Name with hyphens appended back on: " & projectName)
                                    End If
                                End If
                            End If
                        Else
                            ' With number-only folders, the whole folder name is the number and
                            ' projectName stays blank.
                            projectNumber = projectFolder
                        End If

                        'Use the projectID and projectName to find the appropriate project in the DB. If one is found:
                        '   Compare it to the projectID/projectName used for the folder name.
                        '       If different, rename accordingly.
                        Common.logMessage("Requesting WebDAV safe names for ProjectNumber: " & projectNumber)
                        ' The lookup uses only the parsed number; the name is used only for the
                        ' comparison below.
                        project = DORLEMEX.getSafeProjectNames(projectNumber)
                        If Not project Is Nothing Then
                            newProjectNumber = u.OverrideBlank(project.item("WebDavProjectNumber"))
                            newProjectName = u.OverrideBlank(project.item("WebDavProjectName"))
                            Common.logMessage("WebDAV safe names for " & projectNumber & ": " & newProjectNumber & ", " & newProjectName)
                            'Only check to see if the num or name have changed if specific values were returned from the web method
                            'Otherwise, if a blank value was returned for the num and name, the project folder will be renamed to nothing.
                            If newProjectNumber.Length > 0 Then
                                If projectNumber.Trim.ToLower <> newProjectNumber.Trim.ToLower Then
                                    Common.logMessage("Old project number: " & projectNumber & "; New project number: " & newProjectNumber)
                                    needsRename = True
                                End If
                                If needsRename = False Then
                                    If .projectFolder = "Project Number and Name" Then
                                        If projectName.Trim.ToLower <> newProjectName.Trim.ToLower Then
                                            Common.logMessage("Old project name: " & projectName & "; New project name: " & newProjectName)
                                            needsRename = True
                                        End If
                                    End If
                                End If
                                ' Rebuilds the folder name in the same format it was parsed with,
                                ' from the safe number and name.
                                If needsRename = True Then
                                    'project needs to be renamed
                                    newFolderName = newProjectNumber
                                    If .projectFolder = "Project Number and Name" Then
                                        Select Case .projectFormat
                                            Case "Project Number-Name"
                                                newFolderName &= "-"
                                            Case "Project Number Name"
                                                newFolderName &= " "
                                            Case "Project Number - Name"
                                                newFolderName &= " - "
                                        End Select
                                        newFolderName &= newProjectName
                                    End If
                                    If newFolderName.Length > 0 Then
                                        Try
                                            Dim oldFP As String = u.EndsWith(folderParent, "\") & projectFolder
                                            Dim newFP As String = u.EndsWith(folderParent, "\") & newFolderName
                                            'Code added in case the user has performed a manual verification and modified folders accordingly.
                                            If System.IO.Directory.Exists(newFP) Then
                                                Common.logMessage("New project folder already exists: " & newFP)
                                                Common.logMessage("About to copy over the contents of: " & oldFP & " to " & newFP)
                                                Try
                                                    Microsoft.VisualBasic.FileIO.FileSystem.CopyDirectory(oldFP, newFP)
                                                    Common.logMessage("Copy successful")
                                                Catch ex As Exception
                                                    Common.logMessage("Error copying folder: " & ex.Message)
                                                End Try
                                                Common.logMessage("About to rename old folder: " & oldFP & " to " & u.EndsWith(folderParent, "\") & "XXX_" & projectFolder)
                                                System.IO.Directory.Move(oldFP, u.EndsWith(folderParent, "\") & "XXX_" & projectFolder)

                                            Else
                                                Common.logMessage("About to rename:  " & oldFP & " to " & newFP)
                                                System.IO.Directory.Move(oldFP, newFP)
                                                Common.logMessage("Rename successful")
                                            End If
                                            projectPath = newFP
                                        Catch ex As Exception
                                            Common.logMessage("Unable to rename: " & u.EndsWith(folderParent, "\") & projectFolder & " to " & u.EndsWith(folderParent, "\") & newFolderName & ". Message: " & ex.Message)
                                        End Try
                                    End If
                                End If
                            End If
                        Else
                            Common.logMessage("Project not found: " & projectNumber)
                        End If
                    End With
                    ' Runs whether or not the project folder was renamed. projectPath holds the new
                    ' path only after a successful rename.
                    verifyProjectFiles(projectPath)
                End If
            Next
        Catch ex As Exception
            ' Logs this message for any exception, including a missing folderParent, and ends the
            ' remaining project folders under it.
            Common.logMessage("No projects found in folder: " & folderParent)
        End Try

    End Sub

    ''' <summary>
    ''' Fixes one folder tree in three steps: the folder's own name, then the names of its files,
    ''' then each subfolder recursively. An error in one step is caught so the following steps still
    ''' run.
    ''' </summary>
    Private Sub verifyProjectFiles(folderParent As String)
        Try
            Common.logMessage("verifyProjectFiles. Folder: " & folderParent)

            'first, rename the base folder chain
            Try
                Dim di As DirectoryInfo = New DirectoryInfo(folderParent)
                Dim folderName As String = di.Name
                ' Checks for &, %, *, :, # or a leading space. "R&D #2" becomes "R and D  2": "&"
                ' turns into " and ", "#" turns into a space, and only the outer spaces are
                ' trimmed.
                If folderName.IndexOf("&") >= 0 Or folderName.IndexOf("%") >= 0 Or folderName.IndexOf("*") >= 0 Or folderName.IndexOf(":") >= 0 Or folderName.IndexOf("#") >= 0 Or folderName.IndexOf(" ") = 0 Then
                    Common.logMessage("About to rename folder: " & folderName)
                    Dim newFolderPath As String = u.EndsWith(di.Parent.FullName, "\") & folderName.Replace("&", " and ").Replace("%", " percent ").Replace("*", "-").Replace(":", " ").Replace("#", " ").Trim
                    System.IO.Directory.Move(di.FullName, newFolderPath)
                    ' Later steps use the new path. If the move throws, the empty Catch keeps the
                    ' old path.
                    folderParent = newFolderPath
                End If
            Catch ex As Exception

            End Try

            'then, files
            Try
                ' One Try covers the whole loop, so a failed File.Move, for example when the safe
                ' name already exists, skips the remaining files in this folder. Subfolders are
                ' still processed.
                Dim projectFiles() As String = Directory.GetFiles(folderParent)
                For Each projectFile As String In projectFiles
                    'Check to see if the file needs to be renamed
                    setVerifyProgress(projectFile)
                    Dim fi = New FileInfo(projectFile)
                    Dim fileName As String = fi.Name
                    Dim safeFileName As String = Conversion.safeFileName(fileName)
                    If fileName.ToLower <> safeFileName.ToLower Then
                        'Rename!
                        Common.logMessage("About to rename: " & projectFile)
                        System.IO.File.Move(u.EndsWith(fi.Directory.FullName, "\") & fileName, u.EndsWith(fi.Directory.FullName, "\") & safeFileName)
                    ElseIf fileName.IndexOf("..") >= 0 Then
                        'Rename!
                        Common.logMessage("About to rename: " & projectFile)
                        System.IO.File.Move(u.EndsWith(fi.Directory.FullName, "\") & fileName, u.EndsWith(fi.Directory.FullName, "\") & fileName.Replace("..", "."))
                    End If
                Next
            Catch ex As Exception
                'probably because there are no files in the folder
            End Try

            'then, recurse through all subfolders
            Dim projectFolders() As String = Directory.GetDirectories(folderParent)
            For Each projectFolder As String In projectFolders
                verifyProjectFiles(projectFolder)
            Next

        Catch ex As Exception
            Common.logMessage("Error during verifyProjectFiles: " & ex.Message)
        End Try
    End Sub

    Public Sub stopVerify()
        inVerify = False
    End Sub

    ''' <summary>
    ''' Replaces characters one after another. Each replacement adds only "_", "-", spaces or
    ''' letters, which no later step changes. "Q&amp;A (final)?.pdf" becomes "Q_and_A  final _.pdf".
    ''' Only leading spaces are trimmed, and runs of dots are then collapsed. It is Shared so it
    ''' needs no Conversion instance.
    ''' </summary>
    Public Shared Function safeFileName(fileName As String) As String
        Dim result As String

        'remove invalid chars
        result = fileName.Replace("&", "_and_").Replace("%", "_percent_").Replace("$", "_").Replace("*", "-").Replace(":", "_").Replace(";", "_").Replace("#", "_").Replace("""", "_").Replace("<", "_").Replace(">", "_").Replace("?", "_").Replace("\", "_").Replace("/", "_").Replace("|", " ").Replace("'", "_").Replace("(", " ").Replace(")", " ").Replace("+", " ").TrimStart(" "c)

        'remove multiple consecutive dots
        result = replaceMultipleDots(result)

        Return result
    End Function
    ''' <summary>
    ''' Finds the first run of two or more dots, measures its length, and replaces every run of
    ''' exactly that length with one dot. "a...b" has its run at index 1 ending before index 4, so
    ''' dotCount is 3 and the result is "a.b".
    ''' </summary>
    Private Shared Function replaceMultipleDots(fileName As String) As String
        Dim idx1 As Integer = fileName.IndexOf("..")
        If idx1 < 0 Then Return fileName
        'find all dots 
        Dim idx2 As Integer = fileName.Length
        ' The scan starts on a dot, so idx2 ends at least two past idx1. If the run reaches the
        ' end of the name, idx2 stays at Length, so "name.." gives "name.".
        For x As Integer = idx1 To fileName.Length - 1
            If fileName.Substring(x, 1) <> "." Then
                idx2 = x
                Exit For
            End If
        Next
        Dim dotCount As Integer = idx2 - idx1
        Dim dots As New String("."c, dotCount)

        Return fileName.Replace(dots, ".") ' replace the run of dots with a single dot
    End Function

    ''' <summary>
    ''' Uses its companyKey argument rather than config.companyKey, and overwrites it with each
    ''' company's key inside the loop. For each company it loads the projects map once and passes it
    ''' over the same active and archive roots that verifyFolders uses.
    ''' </summary>
    Public Sub renameProjectFolderToProjectNumName(companyKey As Long)
        Dim item As ASObject
        Dim companyArray As Array
        Dim companies As ArrayList
        Common.logMessage("Beginning Rename Project Folder to Num-Name")
        If companyKey > 0 Then
            'Otherwise, they are converting only one company.
            companies = New ArrayList
            item = New ASObject
            item.item("CompanyKey") = companyKey
            companies.Add(item)

        Else
            'All companies
            DORLEMEX.init(-318)
            companyArray = DORLEMEX.getCompanies(1)
            companies = If(companyArray Is Nothing, Nothing, New ArrayList(companyArray))
        End If
        If companies Is Nothing = False Then
            For Each item In companies
                With item
                    If item Is Nothing = False Then
                        companyKey = u.OverrideBlank(item.item("CompanyKey"), 0, "")
                        Common.logMessage("CompanyKey: " & companyKey.ToString)

                        'Initialize for this company
                        DORLEMEX.init(companyKey)

                        ' An empty map skips the company without touching its folders.
                        Dim htProjects As Hashtable = DORLEMEX.getProjects
                        If htProjects.Count > 0 Then
                            Dim basePath As String = config.getFilePath(DORLEMEX.companyKey)
                            Dim folderPath As String = ""
                            For currInactive As Int16 = 0 To 1
                                Select Case config.archiveInactiveProjects
                                    Case True
                                        Select Case currInactive
                                            Case 0
                                                folderPath = u.EndsWith(basePath, "\") & "active"
                                            Case 1
                                                folderPath = u.EndsWith(basePath, "\") & "archive"
                                            Case Else
                                                ' Exit For leaves only the root loop, so the next
                                                ' company is still processed.
                                                Exit For
                                        End Select
                                    Case False
                                        If currInactive > 0 Then
                                            'only look at active
                                            Exit For
                                        End If
                                        folderPath = u.EndsWith(basePath, "\") & "active"
                                End Select
                                renameProjectFolderToProjectNumName(folderPath, htProjects)
                            Next
                        End If

                    End If
                End With
            Next
        End If
    End Sub

    'Note: This should only be run if ProjectNum-ProjectName was changed to ProjectNumProjectName
    'Attempts to rename folder without regard to whether the code started with a number or letter
    Private Sub renameProjectFolderToProjectNumName(folderParent As String, htProjects As Hashtable)
        Dim projectNumber As String
        Dim projectFolder As String
        Dim projectName As String
        For Each clientFolder As String In System.IO.Directory.GetDirectories(folderParent)
            For Each projectFolder In System.IO.Directory.GetDirectories(clientFolder)
                projectName = ""
                If projectFolder.Length > clientFolder.Length + 1 Then
                    Common.logMessage("Full Project path: " & projectFolder)
                    projectNumber = projectFolder.Substring(clientFolder.Length + 1)
                    Common.logMessage("Project Number: " & projectNumber)
                    Try
                        If htProjects.Contains(projectNumber) Then
                            projectName = htProjects(projectNumber)
                            If projectName.Length > 0 Then
                                ' Directory.Move throws when the target exists; the Catch logs it
                                ' and the loop goes on with the next project folder.
                                System.IO.Directory.Move(projectFolder, u.EndsWith(clientFolder, "\") & projectName)
                                Common.logMessage("Folder Renamed to: " & projectName)
                            End If
                        Else
                            Common.logMessage("Unable to locate ProjectNumber: " & projectNumber)
                        End If
                    Catch ex As Exception
                        Common.logMessage("Error renaming to: " & projectName & ". Error: " & ex.Message)
                    End Try
                End If

            Next
        Next

    End Sub
End Class
