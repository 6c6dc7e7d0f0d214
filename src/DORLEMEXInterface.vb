''' <summary>
''' Gives one data-access interface over two backends chosen from the configuration: a direct
''' database connection when a connection string is set, otherwise HTTP posts to a services page on
''' the website. Each public method checks isDBMode and either runs SQL or a stored procedure
''' through the DAL, or clears the HTTP helper, adds its own parameters and executes a named remote
''' method, reading fields such as "data" and "table" from the deserialized reply. The constructor
''' picks the mode through connect, while init stores the company key that most queries use (0 until
''' init runs) and, in Web mode, builds the auth token sent with every post. Web calls share one
''' HTTP instance, so each starts with clearParams so that parameters from an earlier call are not
''' sent again.
''' </summary>
Public Class DORLEMEXInterface
    ''' <summary>
    ''' Collects query-string and body parameters, posts them together with a method name and the
    ''' auth token, and parses the reply with WJsonSerializer; the parameters persist between posts
    ''' until clearParams replaces them.
    ''' </summary>
    Private Class HTTP
        Private u As New Utilities
        Private ser As New WJsonSerializer

        ''' <summary>
        ''' Appended to the base URL in the constructor to form the single endpoint that every call
        ''' posts to.
        ''' </summary>
        Private Const PAGE As String = "services/WebDAV.aspx"
        Private url As String = ""
        ''' <summary>
        ''' Query-string parameters; postReturnString appends each one to the URL as key=value
        ''' without escaping.
        ''' </summary>
        Private qs As New com.TheSilentGroup.Fluorine.ASObject
        ''' <summary>
        ''' Body parameters; they are serialized as a whole and sent in the params field of the form
        ''' body.
        ''' </summary>
        Private parms As New com.TheSilentGroup.Fluorine.ASObject
        ''' <summary>
        ''' Stays empty until init runs, so a post made before init sends an empty a field.
        ''' </summary>
        Private auth As String = ""

        Public Sub New(url As String)
            Me.url = u.EndsWith(url, "/") & PAGE
        End Sub

        Public Sub init(userKey As Long, companyKey As Long)
            ' The token is built from the text userKey|companyKey; for example, keys -318 and 42
            ' give "-318|42" before Encrypt is applied.
            auth = u.Encrypt(userKey & "|" & companyKey, True)
        End Sub

        Public Sub clearParams()
            ' Fresh instances are created rather than the old ones being emptied; every caller in
            ' the outer class calls this before adding its own parameters.
            qs = New com.TheSilentGroup.Fluorine.ASObject
            parms = New com.TheSilentGroup.Fluorine.ASObject
        End Sub

        Public Sub addQSParam(paramName As String, value As Object)
            ' Assigning by key means a second value for the same name replaces the first.
            qs(paramName) = u.OverrideBlank(value)
        End Sub

        Public Sub addParam(paramName As String, value As Object)
            parms(paramName) = u.OverrideBlank(value)
        End Sub

        Public Function exec(methodName As String) As com.TheSilentGroup.Fluorine.ASObject
            ' Posts the request and parses the raw reply as an object; exceptions from either the
            ' post or the parse reach the caller.
            Return DeserializeObject(postReturnString(methodName))
        End Function

        Public Function postReturnString(methodName As String) As String
            Dim qsString As String = url
            ' first turns True once a pair has been written, so the first parameter gets "?" and
            ' later ones get "&"; for example, a=1 and b=2 give url?a=1&b=2, in the ASObject's
            ' enumeration order.
            Dim first As Boolean = False
            For Each de As DictionaryEntry In qs
                If first Then qsString &= "&" Else qsString &= "?"
                qsString &= de.Key & "=" & de.Value
                first = True
            Next

            ' The body always carries three fields: the method name, the serialized body
            ' parameters, URL-encoded like any form value, and the auth token.
            Dim post As String = "m=" & methodName & "&params=" & Uri.EscapeDataString(SerializeASObject(parms)) & "&a=" & auth
            ' The request is sent as a URL-encoded form body, and the response comes back as a raw
            ' string for exec to deserialize.
            Return u.httpPostXML(qsString, post, 180000, "POST", "application/x-www-form-urlencoded; charset=UTF-8")
        End Function

        Function SerializeASObject(value As com.TheSilentGroup.Fluorine.ASObject) As String
            Return ser.SerializeASObject(value)
        End Function

        Function DeserializeObject(val As String) As com.TheSilentGroup.Fluorine.ASObject
            Return ser.DeserializeObject(val)
        End Function

        Function DeserializeArray(val As String) As Array
            Return ser.DeserializeArray(val)
        End Function
    End Class

    ''' <summary>
    ''' DB is chosen when a connection string is configured, Web otherwise; connect sets the mode
    ''' and every public method branches on it.
    ''' </summary>
    Private Enum ConnectionMode
        DB
        Web
    End Enum
    Public Const ACTIVE_FOLDER As String = "active"
    Public Const ARCHIVE_FOLDER As String = "archive"
    ''' <summary>
    ''' Also used as the reply key that getConversionData reads the attachments list from.
    ''' </summary>
    Public Const ATTACHMENT_FOLDER As String = "attachments"
    Public Const REVIEW_FOLDER As String = "reviews"

    Public statusFolder As String
    Private mode As ConnectionMode
    Private d As DAL
    Private ro As New RemoteObjectRequest
    Private wj As HTTP
    Private u As New Utilities
    Private config As Config
    Private _companyKey As Long
    Private _userKey As Long

    Public ReadOnly Property isDBMode As Boolean
        Get
            Return mode = ConnectionMode.DB
        End Get
    End Property

    Public ReadOnly Property companyKey As Long
        Get
            Return _companyKey
        End Get
    End Property

    Public ReadOnly Property userKey As Long
        Get
            Return _userKey
        End Get
    End Property

    Public Sub New(config As Config)
        Me.config = config
        ' The mode is chosen immediately, but the keys stay 0 until init is called.
        connect()
    End Sub

    ''' <summary>
    ''' Picks the mode and the website URL from the config's current settings. Main calls it again
    ''' after each save.
    ''' </summary>
    Public Sub connect()
        ' Dropping the helper means that in DB mode no HTTP object is kept from an earlier Web
        ' configuration; the database object is not cleared when switching to Web mode.
        wj = Nothing
        ' Any non-empty connection string selects DB mode, even when a web URL is also configured.
        If config.connectionString.Length > 0 Then
            mode = ConnectionMode.DB
            d = New DAL(config.connectionString)
        Else
            mode = ConnectionMode.Web
            wj = New HTTP(config.webURL)
        End If
    End Sub

    Public Function testConnection() As String
        Try
            ' Creates a helper when none exists, so the website URL is tested even in DB mode; the
            ' helper stays set afterwards, and a later init then gives it the auth token.
            If wj Is Nothing Then wj = New HTTP(config.webURL)
            wj.clearParams()
            Dim result As com.TheSilentGroup.Fluorine.ASObject = wj.exec("testConnection")
            ' An empty string means success; a blank success field gives "Error connecting", and
            ' any exception from the post or the parse returns its message instead.
            Return IIf(u.OverrideBlank(result("success")).Length > 0, "", "Error connecting")
        Catch ex As Exception
            Return ex.Message
        End Try
    End Function

    Public Sub init(companyKey As Long)
        ' A fixed user key, not taken from the config; it goes into the auth token together with
        ' the company key.
        _userKey = -318
        _companyKey = companyKey
        ' In DB mode there is normally no helper, so only the keys are stored; a helper created by
        ' testConnection is initialized as well.
        If Not wj Is Nothing Then
            wj.init(_userKey, _companyKey)
        End If
    End Sub

    ''' <summary>
    ''' usingWebDav filters companies by their preference flag; the default of 0 lists companies
    ''' whose flag is not set.
    ''' </summary>
    Public Function getCompanies(Optional usingWebDav As Short = 0) As Array
        If isDBMode Then
            d.RemoveParameters()
            ' Only active, unlocked companies with no owner company are returned; a company
            ' without a tPreference row counts as 0 through the LEFT JOIN and ISNULL.
            Return ro.getArrayFromDataTable(d.ExecuteDataTable(CommandType.Text, "SELECT c.CompanyKey FROM tCompany c (nolock) LEFT JOIN tPreference p (nolock) ON c.CompanyKey = p.CompanyKey WHERE c.Active = 1 AND ISNULL(c.Locked, 0) = 0 AND c.OwnerCompanyKey IS NULL AND ISNULL(p.UsingWebDav, 0) = " & usingWebDav.ToString))
        Else
            wj.clearParams()
            wj.addParam("usingWebDav", usingWebDav)
            Dim companiesResult As com.TheSilentGroup.Fluorine.ASObject = wj.exec("getConversionCompanies")
            ' The Web reply is expected as data.table; a missing level at any point gives Nothing
            ' instead of an exception.
            If Not companiesResult Is Nothing AndAlso companiesResult("data") IsNot Nothing Then
                If companiesResult("data")("table") IsNot Nothing Then Return companiesResult("data")("table")
            End If
            Return Nothing
        End If
    End Function


    ''' <summary>
    ''' Exceptions are logged and the ConversionData is returned anyway, so callers get whatever was
    ''' filled in before the failure.
    ''' </summary>
    Public Function getConversionData() As ConversionData
        Dim cd As New ConversionData
        Try
            With cd
                If isDBMode Then
                    d.RemoveParameters()
                    d.AddParameter("@CompanyKey", _companyKey)
                    ' The procedure's result sets are read by position: folders, security, files,
                    ' then attachments, so the indexes depend on that order.
                    Dim ds As System.Data.DataSet = d.ExecuteDataset("sptWebDavGetConversionData")
                    If Not ds Is Nothing Then
                        .setFolders(ro.getArrayFromDataTable(ds.Tables(0)))
                        .security = ro.getArrayFromDataTable(ds.Tables(1))
                        .files = ro.getArrayFromDataTable(ds.Tables(2))
                        .attachments = ro.getArrayFromDataTable(ds.Tables(3))
                    End If
                Else
                    wj.clearParams()
                    Dim conversionData As com.TheSilentGroup.Fluorine.ASObject = wj.exec("getConversionData")
                    ' Each list is copied only when its key is present in the reply, so a missing
                    ' key leaves that part of the ConversionData as constructed.
                    If Not conversionData Is Nothing AndAlso conversionData("data") IsNot Nothing Then
                        If conversionData("data")("folders") IsNot Nothing Then .setFolders(conversionData("data")("folders"))
                        If conversionData("data")("security") IsNot Nothing Then .security = conversionData("data")("security")
                        If conversionData("data")("files") IsNot Nothing Then .files = conversionData("data")("files")
                        If conversionData("data")(ATTACHMENT_FOLDER) IsNot Nothing Then .attachments = conversionData("data")(ATTACHMENT_FOLDER)
                    End If
                End If
            End With
            Return cd
        Catch ex As Exception
            logMessage("Error in getConversionData: " & ex.Message)
            Return cd
        End Try
    End Function

    ''' <summary>
    ''' Builds a lookup of project number to display text "number - name" from either backend.
    ''' </summary>
    Public Function getProjects() As Hashtable
        Dim p As Array = Nothing

        If isDBMode Then
            d.RemoveParameters()
            Dim dt As System.Data.DataTable = d.ExecuteDataTable(CommandType.Text, "SELECT ProjectNumber, ProjectName FROM tProject (nolock) WHERE CompanyKey = " & _companyKey.ToString)
            If Not dt Is Nothing Then p = ro.getArrayFromDataTable(dt)
        Else
            wj.clearParams()
            Dim result As com.TheSilentGroup.Fluorine.ASObject = wj.exec("getProjects")
            If Not result Is Nothing Then
                If result("data") IsNot Nothing Then
                    If result("data")("table") IsNot Nothing Then p = result("data")("table")
                End If
            End If
        End If

        Dim projects As New Hashtable
        If p IsNot Nothing Then
            Dim projNum As String
            ' When a project number repeats, the first name is kept; rows (P1, Alpha) and (P1,
            ' Beta) give the single entry P1 with the value "P1 - Alpha".
            For Each o As com.TheSilentGroup.Fluorine.ASObject In p
                projNum = u.OverrideBlank(o("ProjectNumber"))
                If Not projects.Contains(projNum) Then
                    projects.Add(projNum, projNum & " - " & u.OverrideBlank(o("ProjectName")))
                End If
            Next
        End If
        Return projects
    End Function

    Public Sub setProjectArchive(projectKey As Long)
        If isDBMode Then
            d.RemoveParameters()
            ' Sets the FilesArchived flag for a single project, found by its key.
            d.ExecNonQuery(CommandType.Text, "UPDATE tProject SET FilesArchived = 1 WHERE ProjectKey = " & projectKey.ToString)
        Else
            wj.clearParams()
            wj.addParam("projectKey", projectKey)
            wj.exec("setProjectArchive")
        End If
    End Sub

    Public Sub updateFolderPath(folder As Folder)
        With folder
            If isDBMode Then
                Dim sql As String = "UPDATE tDAFolder SET WebDavPath = " & u.SQLValue(.webDavPath) & ", WebDavRelativePath = " & u.SQLValue(.webDavRelativePath) & " WHERE FolderKey = " & .folderKey
                ' In DB mode a failed update is logged with its SQL and swallowed, while in Web
                ' mode exceptions from exec reach the caller.
                Try
                    d.RemoveParameters()
                    d.ExecNonQuery(CommandType.Text, sql)
                Catch ex As Exception
                    logMessage("Error updating folder: " & ex.Message & ". SQL: " & sql)
                End Try
            Else
                wj.clearParams()
                wj.addParam("folderKey", .folderKey)
                wj.addParam("webDAVPath", .webDavPath)
                wj.addParam("webDAVRelativePath", .webDavRelativePath)
                ' The reply is not read; only an exception signals failure.
                wj.exec("updateFolderPath")
            End If
        End With
    End Sub

    ''' <summary>
    ''' Writes one entity's WebDAV permissions for a folder path, then links the folder right to the
    ''' resulting security record.
    ''' </summary>
    Public Sub updateSecurity(folderKey As Long, projectKey As Long, oldEntity As String, entity As String, entityKey As Long, path As String, addFolder As Short, deleteFolder As Short, renameMoveFolder As Short, viewFolder As Short, addFile As Short, updateFile As Short, deleteFile As Short, renameMoveFile As Short)
        If isDBMode Then
            d.RemoveParameters()
            d.AddParameter("@CompanyKey", _companyKey)
            d.AddParameter("@ProjectKey", projectKey)
            d.AddParameter("@Entity", entity)
            d.AddParameter("@EntityKey", entityKey)
            d.AddParameter("@Path", path)
            d.AddParameter("@AddFolder", addFolder)
            d.AddParameter("@DeleteFolder", deleteFolder)
            d.AddParameter("@RenameMoveFolder", renameMoveFolder)
            d.AddParameter("@ViewFolder", viewFolder)
            ' ModifyFolderSecurity is always sent as 0; it is not a parameter of this method.
            d.AddParameter("@ModifyFolderSecurity", 0)
            d.AddParameter("@AddFile", addFile)
            d.AddParameter("@UpdateFile", updateFile)
            d.AddParameter("@DeleteFile", deleteFile)
            d.AddParameter("@RenameMoveFile", renameMoveFile)
            d.ExecNonQuery("sptWebDavSecurityUpdate")
            ' Read right after the procedure runs and before the parameters are cleared for the
            ' follow-up statement.
            Dim webDavKey As Long = d.ReturnValue
            d.RemoveParameters()
            ' The right is matched on oldEntity, so it is still found when the entity name changes
            ' in the same call; single quotes are doubled for the SQL literal.
            d.ExecNonQuery(CommandType.Text, "UPDATE tDAFolderRight SET WebDavSecurityKey = " & webDavKey.ToString & " WHERE FolderKey = " & folderKey.ToString & " AND Entity = '" & u.OverrideBlank(oldEntity).Replace("'", "''") & "' AND EntityKey = " & entityKey.ToString)
        Else
            wj.clearParams()
            wj.addParam("folderKey", folderKey)
            wj.addParam("projectKey", projectKey)
            wj.addParam("oldEntity", oldEntity)
            wj.addParam("entity", entity)
            wj.addParam("entityKey", entityKey)
            wj.addParam("path", path)
            wj.addParam("addFolder", addFolder)
            wj.addParam("deleteFolder", deleteFolder)
            wj.addParam("renameMoveFolder", renameMoveFolder)
            wj.addParam("viewFolder", viewFolder)
            wj.addParam("addFile", addFile)
            wj.addParam("updateFile", updateFile)
            wj.addParam("deleteFile", deleteFile)
            wj.addParam("renameMoveFile", renameMoveFile)
            ' In Web mode the remote method receives every value, including oldEntity, and handles
            ' both steps itself.
            wj.exec("updateSecurityFromConversion")
        End If
    End Sub


    Public Sub initSecurity(Optional allCompanies As Boolean = False)
        If isDBMode Then
            d.RemoveParameters()
            ' allCompanies sends -1 in place of the company key; Web mode sends the flag itself
            ' instead.
            d.AddParameter("@CompanyKey", IIf(allCompanies, -1, _companyKey))
            d.ExecNonQuery("sptWebDavSecurityInitDefault")
        Else
            wj.clearParams()
            wj.addParam("allCompanies", allCompanies)
            wj.exec("initSecurityFromConversion")
        End If
    End Sub

    ''' <summary>
    ''' Records either a file's WebDAV path or its conversion log in DB mode, and sends both values
    ''' in Web mode.
    ''' </summary>
    Public Sub updateFile(fileKey As Long, Optional webDavPath As String = "", Optional conversionLog As String = "")
        If isDBMode Then
            Dim sql As String = "UPDATE tDAFile SET"
            ' Only one column is written per call: the path when it is given, otherwise the log;
            ' for example, updateFile(7, "", "failed") sets WebDavConversionLog for FileKey 7.
            If webDavPath.Length > 0 Then
                sql &= " WebDavPath = " & u.SQLValue(webDavPath)
            Else
                sql &= " WebDavConversionLog = " & u.SQLValue(conversionLog)
            End If
            Try
                d.RemoveParameters()
                d.ExecNonQuery(CommandType.Text, sql & " WHERE FileKey = " & fileKey.ToString)
            Catch ex As Exception
                logMessage("Error in updateFile: " & ex.Message & ". SQL: " & sql)
            End Try
        Else
            wj.clearParams()
            wj.addParam("fileKey", fileKey)
            wj.addParam("webDavPath", webDavPath)
            wj.addParam("conversionLog", conversionLog)
            wj.exec("updateFileForConversion")
        End If
    End Sub

    Public Sub updateAttachment(attachmentKey As Long, Optional path As String = "", Optional conversionLog As String = "")
        If isDBMode Then
            Dim sql As String = "UPDATE tAttachment SET"
            ' Uses the same either-or rule as updateFile: a non-empty path updates Path, otherwise
            ' the conversion log is written.
            If path.Length > 0 Then
                sql &= " Path = " & u.SQLValue(path)
            Else
                sql &= " WebDavConversionLog = " & u.SQLValue(conversionLog)
            End If
            Try
                d.RemoveParameters()
                d.ExecNonQuery(CommandType.Text, sql & " WHERE AttachmentKey = " & attachmentKey.ToString)
            Catch ex As Exception
                logMessage("Error in updateAttachment: " & ex.Message & ". SQL: " & sql)
            End Try
        Else
            wj.clearParams()
            wj.addParam("attachmentKey", attachmentKey)
            wj.addParam("path", path)
            wj.addParam("conversionLog", conversionLog)
            wj.exec("updateAttachmentForConversion")
        End If
    End Sub

    Public Sub updateLinks()
        If isDBMode Then
            d.RemoveParameters()
            ' Takes no company key or other parameters in either mode.
            d.ExecNonQuery("sptLinkUpdateWebDavLinks")
        Else
            wj.clearParams()
            wj.exec("updateLinks")
        End If
    End Sub

    Public Sub finalizeConversion()
        If isDBMode Then
            d.RemoveParameters()
            ' Limited to the company stored by init.
            d.AddParameter("@CompanyKey", _companyKey)
            d.ExecNonQuery("sptWebDavFinalizeConversion")
        Else
            wj.clearParams()
            wj.addParam("companyKey", _companyKey)
            wj.exec("finalizeConversion")
        End If
    End Sub

    Public Sub activate(setActive As Boolean, Optional activateCompanyKey As Long = 0)
        If isDBMode Then
            ' setActive becomes the literal 1 or 0 in the SET clause.
            Dim sql As String = "UPDATE tPreference SET UsingWebDav = " & IIf(setActive, "1", "0") & " WHERE CompanyKey"
            ' A key of 0 applies the flag to every active, unlocked company that has no owner; any
            ' other key changes only that company.
            If activateCompanyKey = 0 Then
                sql &= " IN (SELECT CompanyKey FROM tCompany (nolock) WHERE Active = 1 AND ISNULL(Locked, 0) = 0 AND OwnerCompanyKey IS NULL)"
            Else
                sql &= " = " & activateCompanyKey
            End If
            d.RemoveParameters()
            d.ExecNonQuery(CommandType.Text, sql)
        Else
            wj.clearParams()
            wj.addParam("activateCompanyKey", activateCompanyKey)
            wj.addParam("setActive", setActive)
            wj.exec("activateWebDavFromConversion")
        End If
    End Sub

    ''' <summary>
    ''' Returns the client's row as an ASObject; on a DB error, or a Web reply without clientRow, it
    ''' falls through to an empty ASObject instead of Nothing.
    ''' </summary>
    Public Function getSafeClientNames(clientID As String) As com.TheSilentGroup.Fluorine.ASObject
        If isDBMode Then
            Try
                ' The call is logged before it runs, so the log shows the attempt even if the
                ' procedure fails.
                logMessage("Calling sptCompanyGetForWebDav " & _companyKey.ToString & ", " & clientID)
                d.RemoveParameters()
                d.AddParameter("@OwnerCompanyKey", _companyKey)
                d.AddParameter("@ClientID", clientID)
                Return ro.buildASObjectFromDataRow(d.ExecuteDataRow("sptCompanyGetForWebDav"))
            Catch ex As Exception
                logMessage("Error calling sptCompanyGetForWebDav: " & ex.Message)
            End Try
        Else
            wj.clearParams()
            wj.addParam("ownerCompanyKey", _companyKey)
            wj.addParam("clientID", clientID)
            Dim result As com.TheSilentGroup.Fluorine.ASObject = wj.exec("getSafeClientNames")
            If Not result Is Nothing AndAlso result("clientRow") IsNot Nothing Then
                Return result("clientRow")
            End If
        End If

        Return New com.TheSilentGroup.Fluorine.ASObject
    End Function

    ''' <summary>
    ''' Works like getSafeClientNames, but for a project number, and reads projectRow from the Web
    ''' reply.
    ''' </summary>
    Public Function getSafeProjectNames(projectNumber As String) As com.TheSilentGroup.Fluorine.ASObject
        If isDBMode Then
            Try
                logMessage("Calling sptProjectGetForWebDav " & _companyKey.ToString & ", " & projectNumber)
                d.RemoveParameters()
                d.AddParameter("@CompanyKey", _companyKey)
                d.AddParameter("@ProjectNumber", projectNumber)
                Return ro.buildASObjectFromDataRow(d.ExecuteDataRow("sptProjectGetForWebDav"))
            Catch ex As Exception
                logMessage("Error calling sptProjectGetForWebDav: " & ex.Message)
            End Try
        Else
            wj.clearParams()
            wj.addParam("companyKey", _companyKey)
            wj.addParam("projectNumber", projectNumber)
            Dim result As com.TheSilentGroup.Fluorine.ASObject = wj.exec("getSafeProjectNames")
            If Not result Is Nothing AndAlso result("projectRow") IsNot Nothing Then
                Return result("projectRow")
            End If
        End If

        Return New com.TheSilentGroup.Fluorine.ASObject
    End Function

    ''' <summary>
    ''' Lists each attachment's key, file name and path for the current company.
    ''' </summary>
    Public Function getAttList() As Array
        If isDBMode Then
            Dim sql As String = "SELECT AttachmentKey, FileName, Path FROM tAttachment (nolock) WHERE CompanyKey = " & _companyKey.ToString
            d.RemoveParameters()
            Return ro.getArrayFromDataTable(d.ExecuteDataTable(CommandType.Text, sql))
        Else
            wj.clearParams()
            Dim result As com.TheSilentGroup.Fluorine.ASObject = wj.exec("getAttList")
            If Not result Is Nothing AndAlso result("data") IsNot Nothing Then
                If result("data")("table") IsNot Nothing Then Return result("data")("table")
            End If
            ' In Web mode a missing data.table gives a zero-length array rather than Nothing.
            Dim al As New ArrayList
            Return al.ToArray
        End If
    End Function

    Public Sub updateAttachmentFileName(attachmentKey As Long, fileName As String)
        If isDBMode Then
            ' Single quotes in the name are doubled so that the name stays inside the SQL literal.
            Dim sql As String = "UPDATE tAttachment SET FileName = '" & u.OverrideBlank(fileName).Replace("'", "''") & "' WHERE AttachmentKey = " & attachmentKey.ToString
            d.RemoveParameters()
            d.ExecNonQuery(CommandType.Text, sql)
        Else
            wj.clearParams()
            wj.addParam("attachmentKey", attachmentKey)
            wj.addParam("fileName", fileName)
            wj.exec("updateAttachmentFileName")
        End If
    End Sub

    ''' <summary>
    ''' Sets the size and date added of the attachment with the given path. Returns False if no attachment has that path, True otherwise.
    ''' </summary>
    Public Function setAttSize(path As String, size As Long, dateAdded As Date) As Boolean
        ' In DB mode the path is first checked, then the size and date are written.
        If isDBMode Then

            ' The path is compared case-insensitively by upper-casing both sides; for example,
            ' "Docs/A.pdf" matches a stored "docs/a.pdf".
            Dim sql As String = "SELECT AttachmentKey FROM tAttachment (nolock) WHERE CompanyKey = " & _companyKey & " AND UPPER(Path) = '" & u.OverrideBlank(path).ToUpper.Replace("'", "''") & "'"
            Dim dt As DataTable = d.ExecuteDataTable(CommandType.Text, sql)
            If dt Is Nothing Then
                Return True
            ElseIf dt.Rows.Count = 0 Then
                Return False
            Else
                ' Updates every attachment row in the company that matches the path, using the
                ' same upper-cased comparison as the check above.
                sql = "UPDATE tAttachment SET Size = " & size & ", DateAdded = '" & u.getSQLDate(dateAdded) & "' WHERE CompanyKey = " & _companyKey & " AND UPPER(Path) = '" & u.OverrideBlank(path).ToUpper.Replace("'", "''") & "'"
                d.RemoveParameters()
                d.ExecNonQuery(CommandType.Text, sql)
                Return True
            End If
        Else
            wj.clearParams()
            wj.addParam("path", path)
            wj.addParam("size", size)
            wj.addParam("dateAdded", dateAdded)
            Dim result As com.TheSilentGroup.Fluorine.ASObject = wj.exec("setAttSize")
            If Not result Is Nothing Then
                ' Uses the reply's attExists field, passed through OverrideBlank with True as its
                ' second argument; a null reply returns True on the next line.
                Return u.OverrideBlank(result("attExists"), True)
            End If
            Return True
        End If
    End Function
End Class
