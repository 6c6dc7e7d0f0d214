''' <summary>
''' The web-mode jobs, run through Config, DORLEMEXInterface and Conversion as Main joins them,
''' against the service stand-in and an old file tree made here.
''' </summary>
Public Class JobTests
    Inherits SettingsTest

    ''' <summary>
    ''' Company 100 converts: projects P100 (active, with a Drawings folder) and P200 (inactive),
    ''' rows still to convert and rows already converted. Company 200 already uses WebDAV, 300 is
    ''' locked.
    ''' </summary>
    Private Const DATA As String = "{companies: [
        {CompanyKey: 100, Active: 1, Locked: 0, OwnerCompanyKey: null, UsingWebDav: 0,
         clients: [{CustomerID: 'C1', CompanyName: 'North & Sons'}],
         projects: [{ProjectKey: 10, ProjectNumber: 'P100', ProjectName: 'Tower', FilesArchived: 0},
                    {ProjectKey: 20, ProjectNumber: 'P200', ProjectName: 'Old Yard', FilesArchived: 0}],
         folders: [{FolderKey: 1, ProjectKey: 10, ParentFolderKey: 0, FolderName: 'P100', SystemPath: 'P100', Active: 1, ProjectNumber: 'P100', ProjectName: 'Tower', CustomerID: 'C1', CompanyName: 'North & Sons'},
                   {FolderKey: 2, ProjectKey: 10, ParentFolderKey: 1, FolderName: 'Drawings', SystemPath: 'P100\\Drawings', Active: 1, ProjectNumber: 'P100', ProjectName: 'Tower', CustomerID: 'C1', CompanyName: 'North & Sons'},
                   {FolderKey: 3, ProjectKey: 20, ParentFolderKey: 0, FolderName: 'P200', SystemPath: 'P200', Active: 0, ProjectNumber: 'P200', ProjectName: 'Old Yard', CustomerID: 'C1', CompanyName: 'North & Sons'}],
         security: [{FolderKey: 2, Entity: 'SecurityGroup', EntityKey: 5, AllowAdd: 1, AllowDelete: 0, AllowRead: 1, AllowAddFile: 1, AllowChange: 1},
                    {FolderKey: 1, Entity: 'User', EntityKey: 6, AllowRead: 1, WebDavSecurityKey: 9}],
         files: [{FileKey: 1, FolderKey: 2, FileName: 'plan.pdf'},
                 {FileKey: 2, FolderKey: 3, FileName: 'old.txt'},
                 {FileKey: 3, FolderKey: 2, FileName: 'done.pdf', WebDavPath: 'X:\\done.pdf'},
                 {FileKey: 4, FolderKey: 99, FileName: 'lost.pdf'}],
         attachments: [{AttachmentKey: 15, AssociatedEntity: 'Project', EntityKey: 10, FileName: 'notes.txt', Path: ''},
                       {AttachmentKey: 16, AssociatedEntity: 'Project', EntityKey: 10, FileName: 'Q&A (1).txt', Path: 'Project_10_2020_1_1'}]},
        {CompanyKey: 200, Active: 1, Locked: 0, UsingWebDav: 1, projects: [], clients: []},
        {CompanyKey: 300, Active: 1, Locked: 1, UsingWebDav: 0}]}"

    ''' <summary>
    ''' A new test-class instance, and so a new service process with its own copy of DATA, comes
    ''' with each test (xUnit builds one per test), so the rows one test changes are never seen by
    ''' the next.
    ''' </summary>
    Private ReadOnly service As New ServiceStandIn(DATA)
    Private ReadOnly config As New Config
    Private ReadOnly DORLEMEX As DORLEMEXInterface
    Private WithEvents conversion As Conversion
    Private ReadOnly errors As New List(Of String)

    ''' <summary>
    ''' The Config is filled in before the interface and Conversion are built from it. The File
    ''' Storage Path and the old tree both sit under the test's temporary Folder, so the base
    ''' Dispose deletes them.
    ''' </summary>
    Public Sub New()
        config.webURL = service.Url
        config.filePath = Path.Combine(Folder, "dav")
        config.oldDAPath = Path.Combine(Folder, "old")
        config.companyKey = 100
        DORLEMEX = New DORLEMEXInterface(config)
        conversion = New Conversion(config, DORLEMEX)
        ' The old tree is laid out as company key, then Files, then each folder's SystemPath. A
        ' revision sits in a ~Revisions folder beside its file and is expected to land beside
        ' plan.pdf as plan_1.pdf.
        oldFile("100/Files/P100/Drawings/plan.pdf", "plan")
        oldFile("100/Files/P100/Drawings/~Revisions/plan_1.pdf", "plan rev 1")
        oldFile("100/Files/P200/old.txt", "old")
        ' Attachments sit in the old tree as Attachments\<AttachmentKey>.<extension>. Attachment
        ' 16 has no such file because its row already has a Path.
        oldFile("100/Attachments/15.txt", "notes")
    End Sub

    ''' <summary>
    ''' Creates the parent folders first, so any depth of name can be given.
    ''' </summary>
    Private Sub oldFile(name As String, text As String)
        Dim file As String = Path.Combine(Folder, "old", name)
        Directory.CreateDirectory(Path.GetDirectoryName(file))
        IO.File.WriteAllText(file, text)
    End Sub

    ''' <summary>
    ''' A path under the File Storage Path, as the code writes it and as it stands on disk.
    ''' </summary>
    Private Function stored(ParamArray parts() As String) As String
        ' Joined with backslashes whatever the platform separator is, because the assertions
        ' compare it with the path strings that reach the service.
        Return config.filePath & "\" & String.Join("\", parts)
    End Function

    ''' <summary>
    ''' The real platform path of the same place, for checks on the file system.
    ''' </summary>
    Private Function onDisk(ParamArray parts() As String) As String
        Return Path.Combine({config.filePath}.Concat(parts).ToArray)
    End Function

    Private Sub nameFoldersBy(clientFolder As String, clientFormat As String, projectFolder As String, projectFormat As String)
        config.clientFolder = clientFolder
        config.clientFormat = clientFormat
        config.projectFolder = projectFolder
        config.projectFormat = projectFormat
    End Sub

    ''' <summary>
    ''' Collected rather than thrown, so each test can assert that no error was raised or which ones
    ''' were.
    ''' </summary>
    Private Sub conversion_ErrorEvent(msg As String) Handles conversion.ErrorEvent
        errors.Add(msg)
    End Sub

    <Fact>
    Public Sub ConversionOfOneCompany()
        ' The call returns only after the whole run, which every assertion below relies on.
        conversion.startConversion()

        Assert.Empty(errors)
        ' With the Config defaults, an active project lands under active, then the client ID, then
        ' the project number, then the rest of its SystemPath.
        Assert.Equal("plan", File.ReadAllText(onDisk("active", "C1", "P100", "Drawings", "plan.pdf")))
        Assert.Equal("plan rev 1", File.ReadAllText(onDisk("active", "C1", "P100", "Drawings", "plan_1.pdf")))
        Assert.Equal("old", File.ReadAllText(onDisk("archive", "C1", "P200", "old.txt")))
        ' The old file is still there afterwards, so conversion copies rather than moves.
        Assert.True(File.Exists(Path.Combine(Folder, "old", "100", "Files", "P100", "Drawings", "plan.pdf")))

        ' A subfolder's WebDavPath has no trailing backslash. The project root folder 3 gets one,
        ' as ProjectPathFollowsTheFolderOptions expects.
        Assert.Equal(stored("active", "C1", "P100", "Drawings"), CStr(service.Row(100, "folders", "FolderKey", 2)("WebDavPath")))
        ' The relative path is the part below the project folder: SystemPath P100\Drawings gives
        ' Drawings.
        Assert.Equal("Drawings", CStr(service.Row(100, "folders", "FolderKey", 2)("WebDavRelativePath")))
        ' Only the inactive project P200, whose files went to archive, is marked as archived.
        Assert.Equal(1, CInt(service.Row(100, "projects", "ProjectKey", 20)("FilesArchived")))
        Assert.Equal(0, CInt(service.Row(100, "projects", "ProjectKey", 10)("FilesArchived")))
        Assert.Equal(stored("active", "C1", "P100", "Drawings", "plan.pdf"), CStr(service.Row(100, "files", "FileKey", 1)("WebDavPath")))
        Assert.Equal(stored("archive", "C1", "P200", "old.txt"), CStr(service.Row(100, "files", "FileKey", 2)("WebDavPath")))
        ' File 3 already had a WebDavPath, so it is left as it was and not copied again.
        Assert.Equal("X:\done.pdf", CStr(service.Row(100, "files", "FileKey", 3)("WebDavPath")))
        ' File 4 points at FolderKey 99, which is not in the folder list. The service gets a
        ' conversion log instead of a path, and the service stores that log in
        ' WebDavConversionLog.
        Assert.Equal("FolderKey associated with this file is invalid", CStr(service.Row(100, "files", "FileKey", 4)("WebDavConversionLog")))

        ' Attachments: one folder each, named entity_key_date_time, holding the file by its name.
        Dim attachmentFolder As String = CStr(service.Row(100, "attachments", "AttachmentKey", 15)("Path"))
        ' The folder name is AssociatedEntity_EntityKey_ followed by a four-digit year and six
        ' more numbers, for example Project_10_2020_1_1_9_30_5_123.
        Assert.Matches("^Project_10_\d{4}(_\d+){6}$", attachmentFolder)
        ' Attachments\15.txt is copied into the new folder under the row's FileName, notes.txt.
        Assert.Equal("notes", File.ReadAllText(onDisk("attachments", attachmentFolder, "notes.txt")))
        ' Attachment 16 already had a Path, so it keeps it.
        Assert.Equal("Project_10_2020_1_1", CStr(service.Row(100, "attachments", "AttachmentKey", 16)("Path")))

        ' Security: the unconverted row gets a new WebDAV security row with its rights spread out.
        Dim webDavSecurity = service.Company(100)("webDavSecurity").Children(Of JObject).Single()
        ' The key of the new WebDAV security row is written back onto the security row of folder
        ' 2. That row is matched by folder key, old entity name and entity key.
        Assert.Equal(CLng(webDavSecurity("WebDavSecurityKey")), CLng(service.Row(100, "security", "FolderKey", 2)("WebDavSecurityKey")))
        ' The entity name SecurityGroup is sent with a t in front.
        Assert.Equal("tSecurityGroup", CStr(webDavSecurity("entity")))
        Assert.Equal("Drawings", CStr(webDavSecurity("path")))
        ' The row's five Allow values become eight flags. The only two 0 flags are the delete
        ' ones, matching the row's AllowDelete of 0.
        Assert.Equal({"1", "0", "1", "1", "1", "1", "0", "1"}, {"addFolder", "deleteFolder", "renameMoveFolder", "viewFolder", "addFile", "updateFile", "deleteFile", "renameMoveFile"}.Select(Function(n) CStr(webDavSecurity(n))))
        ' The security row that already held WebDavSecurityKey 9 gets no new row, which is why
        ' Single above finds exactly one.
        Assert.Equal(9, CLng(service.Row(100, "security", "FolderKey", 1)("WebDavSecurityKey")))

        ' The service logs these calls in the order they arrive, so this also checks their order:
        ' init security, then finalize, then update links.
        Assert.Equal({"initSecurityFromConversion 100", "finalizeConversion 100", "updateLinks 100"}, service.Data()("calls").Children(Of JObject).Select(Function(c) CStr(c("method")) & " " & CStr(c("companyKey"))))
        ' The totals count every row fetched, converted or not. There are three folders including
        ' the inactive one, both security rows, all four files and both attachments.
        Assert.Equal({1, 3, 2, 4, 2}, {conversion.totalCompanies, conversion.totalFolders, conversion.totalSecurity, conversion.totalFiles, conversion.totalAttachments})
    End Sub

    <Fact>
    Public Sub ConversionOfAllCompaniesNeedsTheConfirmationAndPassword()
        ' Company key 0 together with useCompanyKey means all companies. This path asks for a Yes
        ' confirmation and then a password.
        config.companyKey = 0
        config.useCompanyKey = True
        ' The Yes answers the confirmation, and OK:wrong types a wrong password into the input
        ' box.
        Using dialogs As New Dialogs("Yes", "OK:wrong")
            conversion.startConversion()
            Assert.Equal("WebDAV Configuration: Invalid password", dialogs.Shown.Last)
        End Using
        ' After the refused password nothing was written and the run flag was cleared.
        Assert.False(Directory.Exists(config.filePath))
        Assert.False(conversion.inConversion)

        ' The second answer types the password that the run accepts.
        Using New Dialogs("Yes", "OK:password_placeholder")
            conversion.startConversion()
        End Using
        ' Company 200 already uses WebDAV and 300 is locked.
        Assert.Equal(1, conversion.totalCompanies)
        ' In all-companies mode each company's tree goes under a folder named by its key, here
        ' 100.
        Assert.True(File.Exists(onDisk("100", "active", "C1", "P100", "Drawings", "plan.pdf")))

        ' With the website out of reach there are no companies, and the run ends.
        config.webURL = "http://localhost:9/"
        ' The interface is connected again, so the next run goes to the new address.
        DORLEMEX.connect()
        Using New Dialogs("Yes", "OK:password_placeholder")
            conversion.startConversion()
        End Using
        ' With no companies the run has nothing to count, yet it still clears inConversion.
        Assert.Equal(0, conversion.totalCompanies)
        Assert.False(conversion.inConversion)
    End Sub

    <Fact>
    Public Sub ConversionStopsBeforeItStartsWithoutCompanyOrOldPath()
        config.companyKey = 0
        ' Company key 0 without useCompanyKey is refused with the multiple-companies error;
        ' errors(0) is checked with Contains because the message says more.
        conversion.startConversion()
        config.companyKey = 100
        config.oldDAPath = ""
        ' An empty old path is refused with its own error. The assertions below show that neither
        ' run created the File Storage Path.
        conversion.startConversion()
        Assert.Equal(2, errors.Count)
        Assert.Contains("Multiple Companies on this WebDAV server", errors(0))
        Assert.Equal("The current Evrebex Digital Assets file path is required", errors(1))
        Assert.False(Directory.Exists(config.filePath))
    End Sub

    ''' <summary>
    ''' Stop skips the rest of the company's items, yet the company is still finalized.
    ''' </summary>
    <Fact>
    Public Sub StopConversionSkipsTheRemainingItems()
        ' Stops the run when the first file's progress is reported.
        AddHandler conversion.Progress, Sub(type, count, total)
                                            If type = Conversion.ProgressType.FILE AndAlso count = 1 Then conversion.stopConversion()
                                        End Sub
        conversion.startConversion()
        ' The file being converted when the stop came is finished. The next file and the
        ' attachments are skipped, and attachment 15's Path stays empty.
        Assert.True(File.Exists(onDisk("active", "C1", "P100", "Drawings", "plan.pdf")))
        Assert.False(File.Exists(onDisk("archive", "C1", "P200", "old.txt")))
        Assert.Equal("", CStr(service.Row(100, "attachments", "AttachmentKey", 15)("Path")))
        Assert.False(conversion.inConversion)
        ' Even after the stop, finalizeConversion still reached the service.
        Assert.Contains("finalizeConversion", service.Data()("calls").Children(Of JObject).Select(Function(c) CStr(c("method"))))
    End Sub

    ''' <summary>
    ''' Where the client and project folders sit, for each folder option.
    ''' </summary>
    <Theory>
    <InlineData("Client ID", "", "Project Number", "", True, "archive\C1\P200")>
    <InlineData("Client ID and Name", "Client ID - Name", "Project Number and Name", "Project Number-Name", True, "archive\C1 - North & Sons\P200-Old Yard")>
    <InlineData("Client ID and Name", "Client ID Name", "Project Number and Name", "Project Number Name", True, "archive\C1 North & Sons\P200 Old Yard")>
    <InlineData("Not used", "", "Project Number and Name", "Project Number - Name", False, "active\P200 - Old Yard")>
    Public Sub ProjectPathFollowsTheFolderOptions(clientFolder As String, clientFormat As String, projectFolder As String, projectFormat As String, archive As Boolean, expected As String)
        ' The four InlineData rows cover each separator: " - ", "-" and a space. Client folder
        ' "Not used" drops the client level, and archive False keeps the inactive P200 under
        ' active.
        nameFoldersBy(clientFolder, clientFormat, projectFolder, projectFormat)
        config.archiveInactiveProjects = archive
        conversion.startConversion()
        ' Folder 3 is the project root, whose WebDavPath ends in a backslash.
        Assert.Equal(stored(expected) & "\", CStr(service.Row(100, "folders", "FolderKey", 3)("WebDavPath")))
    End Sub

    <Fact>
    Public Sub InactiveProjectsAreLeftOutWhenNotIncluded()
        ' With inactive projects left out, folder 3, project 20 and file 2 keep their original
        ' values, and no archive folder is even created.
        config.includeInactiveProjects = False
        conversion.startConversion()
        Assert.Null(service.Row(100, "folders", "FolderKey", 3)("WebDavPath"))
        Assert.Equal(0, CInt(service.Row(100, "projects", "ProjectKey", 20)("FilesArchived")))
        Assert.Null(service.Row(100, "files", "FileKey", 2)("WebDavPath"))
        Assert.False(Directory.Exists(onDisk("archive")))
        ' The active project is still converted as usual.
        Assert.True(File.Exists(onDisk("active", "C1", "P100", "Drawings", "plan.pdf")))
    End Sub

    ''' <summary>
    ''' Folder and file names are made safe: client and project folders take the service's safe
    ''' names, other folders and files the verify rules, and attachments are renamed with their
    ''' rows.
    ''' </summary>
    <Fact>
    Public Sub VerifyFolderAndFileNames()
        nameFoldersBy(Config.CLIENT_FOLDER_ID_NAME, Config.CLIENT_FORMAT_DASH, Config.PROJECT_FOLDER_NUMBER_NAME, Config.PROJECT_FORMAT_DASH)
        ' The project folder is misspelled on disk, so verify has to rename it to the service's
        ' safe name, P100-Tower.
        Dim project As String = onDisk("active", "C1-North & Sons", "P100-Towr")
        Directory.CreateDirectory(Path.Combine(project, "R&D"))
        ' The # here, and the double dot in the next file, are what the verify rules must change.
        File.WriteAllText(Path.Combine(project, "R&D", "a#b.txt"), "")
        File.WriteAllText(Path.Combine(project, "x..y.txt"), "")
        Directory.CreateDirectory(onDisk("attachments", "Project_10_2020_1_1"))
        File.WriteAllText(onDisk("attachments", "Project_10_2020_1_1", "Q&A (1).txt"), "")

        conversion.startVerify()

        ' The & in the client name becomes _and_ for the client folder, which takes the service's
        ' safe name.
        Dim renamed As String = onDisk("active", "C1-North _and_ Sons", "P100-Tower")
        ' The same character follows the verify rules in other folders and files: R&D becomes "R
        ' and D", a#b.txt becomes a_b.txt and x..y.txt becomes x.y.txt.
        Assert.True(File.Exists(Path.Combine(renamed, "R and D", "a_b.txt")))
        Assert.True(File.Exists(Path.Combine(renamed, "x.y.txt")))
        ' "Q&A (1).txt" becomes "Q_and_A  1 .txt": & gives _and_ and each bracket gives a space.
        ' The new name is also written to row 16 through updateAttachmentFileName.
        Assert.True(File.Exists(onDisk("attachments", "Project_10_2020_1_1", "Q_and_A  1 .txt")))
        Assert.Equal("Q_and_A  1 .txt", CStr(service.Row(100, "attachments", "AttachmentKey", 16)("FileName")))
        Assert.False(conversion.inVerify)
    End Sub

    ''' <summary>
    ''' Names that hold the separator themselves match their safe names, so they stay.
    ''' </summary>
    <Fact>
    Public Sub VerifyKeepsNamesThatHoldTheSeparator()
        nameFoldersBy(Config.CLIENT_FOLDER_ID_NAME, Config.CLIENT_FORMAT_SPACE, Config.PROJECT_FOLDER_NUMBER_NAME, Config.PROJECT_FORMAT_SPACE)
        ' _and_ is what the safe name gives for &, so this folder already matches its safe name.
        Dim project As String = onDisk("archive", "C1 North _and_ Sons", "P200 Old Yard")
        Directory.CreateDirectory(project)
        File.WriteAllText(Path.Combine(project, "a.txt"), "")

        conversion.startVerify()

        ' The file is still at its old path, which shows the folder was not renamed.
        Assert.True(File.Exists(Path.Combine(project, "a.txt")))
    End Sub

    <Fact>
    Public Sub SetAttachmentSizes()
        Directory.CreateDirectory(onDisk("attachments", "Project_10_2020_1_1"))
        ' Five bytes, so Size should come out as 5.
        File.WriteAllText(onDisk("attachments", "Project_10_2020_1_1", "Q&A (1).txt"), "12345")
        ' Task_7 has no attachment row with this Path, so the service answers that no attachment
        ' exists.
        Directory.CreateDirectory(onDisk("attachments", "Task_7_2021_2_3"))
        File.WriteAllText(onDisk("attachments", "Task_7_2021_2_3", "stray.txt"), "x")

        conversion.startSetAttSize()

        Dim row As JObject = service.Row(100, "attachments", "AttachmentKey", 16)
        Assert.Equal(5, CLng(row("Size")))
        ' DateAdded comes from the date parts of the folder name: Project_10_2020_1_1 gives 1
        ' January 2020.
        Assert.Equal(New Date(2020, 1, 1), CDate(CStr(row("DateAdded"))))
        Assert.True(File.Exists(onDisk("attachments", "Project_10_2020_1_1", "Q&A (1).txt")))
        ' The folder with no matching row is deleted, while the matched file stays.
        Assert.False(Directory.Exists(onDisk("attachments", "Task_7_2021_2_3")))
        Assert.False(conversion.inSetAttSize)
    End Sub

    ''' <summary>
    ''' For all companies, verify and attachment sizes take the companies that use WebDAV, and a
    ''' stop lets the current company finish but skips the next.
    ''' </summary>
    <Fact>
    Public Sub VerifyAndAttachmentSizesStopBetweenCompanies()
        config.companyKey = 0
        config.useCompanyKey = True
        ' Companies 100 and 200 both use WebDAV after this; 200 already did.
        Assert.True(conversion.activate(True, 100))
        For Each company In {"100", "200"}
            Directory.CreateDirectory(onDisk(company, "active", "C1", "P100"))
            File.WriteAllText(onDisk(company, "active", "C1", "P100", "x..y.txt"), "")
            Directory.CreateDirectory(onDisk(company, "attachments", "Task_7_2021_2_3"))
            File.WriteAllText(onDisk(company, "attachments", "Task_7_2021_2_3", "stray.txt"), "")
        Next
        ' The handler calls both stops at every verify progress report. Per the assertions below,
        ' company 100 still finishes each job and company 200 is skipped.
        AddHandler conversion.VerifyProgress, Sub(path)
                                                  conversion.stopVerify()
                                                  conversion.stopSetAttSize()
                                              End Sub
        conversion.startVerify()
        conversion.startSetAttSize()
        Assert.True(File.Exists(onDisk("100", "active", "C1", "P100", "x.y.txt")))
        Assert.True(File.Exists(onDisk("200", "active", "C1", "P100", "x..y.txt")))
        Assert.False(Directory.Exists(onDisk("100", "attachments", "Task_7_2021_2_3")))
        Assert.True(Directory.Exists(onDisk("200", "attachments", "Task_7_2021_2_3")))
    End Sub

    ''' <summary>
    ''' One company by key; all companies only behind the password, and only those not locked.
    ''' </summary>
    <Fact>
    Public Sub ActivateAndDeactivate()
        ' Reads the UsingWebDav flag of companies 100, 200 and 300 from the saved data, in that
        ' order.
        Dim usingWebDav = Function() {100, 200, 300}.Select(Function(k) CInt(service.Company(k)("UsingWebDav"))).ToArray
        Assert.True(conversion.activate(True, 100))
        Assert.Equal({1, 1, 0}, usingWebDav())
        Assert.True(conversion.activate(False, 200))
        Assert.Equal({1, 0, 0}, usingWebDav())
        ' The answers are a wrong password, OK for the message box that follows, and then the
        ' password that is accepted.
        Using dialogs As New Dialogs("OK:nope", "OK", "OK:password_placeholder")
            ' Without a company key the call covers all companies and asks for the password. The
            ' refused password returns False and changes no flag.
            Assert.False(conversion.activate(False))
            Assert.Equal({1, 0, 0}, usingWebDav())
            Assert.True(conversion.activate(False))
        End Using
        ' Company 300 was already 0 and is locked, so the expected values do not depend on whether
        ' the all-companies call reaches it.
        Assert.Equal({0, 0, 0}, usingWebDav())
    End Sub

    <Fact>
    Public Sub RenameProjectFoldersToNumberAndName()
        Directory.CreateDirectory(onDisk("active", "C1", "P100"))
        Directory.CreateDirectory(onDisk("archive", "C1", "P200"))
        Directory.CreateDirectory(onDisk("active", "C1", "P999"))
        ' Only folders that match a project number of company 100 are renamed, whether under
        ' active or archive. P999 has no project row, so it keeps its name.
        conversion.renameProjectFolderToProjectNumName(100)
        Assert.True(Directory.Exists(onDisk("active", "C1", "P100 - Tower")))
        Assert.True(Directory.Exists(onDisk("archive", "C1", "P200 - Old Yard")))
        Assert.True(Directory.Exists(onDisk("active", "C1", "P999")))
        Assert.False(Directory.Exists(onDisk("active", "C1", "P100")))
    End Sub

    <Fact>
    Public Sub TestConnection()
        ' An empty string means the service answered.
        Assert.Equal("", DORLEMEX.testConnection())
        config.webURL = "http://localhost:9/"
        ' A new interface is built for the changed URL; against an address with nothing listening,
        ' the message is not empty.
        Assert.NotEqual("", New DORLEMEXInterface(config).testConnection())
    End Sub

    ''' <summary>
    ''' A value holding form characters reaches the service as it was sent.
    ''' </summary>
    <Fact>
    Public Sub ValuesWithFormCharactersReachTheServiceWhole()
        DORLEMEX.init(100)
        ' The service splits the posted form with ParseQueryString, so an & or = left unencoded
        ' would break the value apart and a + would turn into a space. Getting the value back
        ' unchanged shows that it was form-encoded.
        DORLEMEX.updateFolderPath(New Folder(Nothing) With {.folderKey = 2, .webDavPath = "D:\R&D + 100%\a=b", .webDavRelativePath = "R&D"})
        Assert.Equal("D:\R&D + 100%\a=b", CStr(service.Row(100, "folders", "FolderKey", 2)("WebDavPath")))
    End Sub

    ''' <summary>
    ''' Stops the service process first; the base Dispose then restores the settings file and
    ''' current folder and deletes the test folder.
    ''' </summary>
    Public Overrides Sub Dispose()
        service.Dispose()
        MyBase.Dispose()
    End Sub

End Class
