' Stand-in for the website's services/WebDAV.aspx page, which can't be had here. It answers the
' methods that WebDAVConfig's DORLEMEXInterface posts as a form (m=<method>&params=<JSON>&a=<token>)
' from a JSON data file of companies with their clients, projects, folders, security rows, files
' and attachments, and writes every change back to that file. It listens on localhost only.
' Usage: mono WebDAVService.exe <port> <data file>
Imports System.IO
Imports System.Net
Imports System.Web

Module Program

    Private dataFile As String
    Private data As JObject

    Sub Main(args() As String)
        dataFile = args(1)
        data = JObject.Parse(File.ReadAllText(dataFile))
        Dim listener As New HttpListener
        listener.Prefixes.Add("http://localhost:" & args(0) & "/")
        listener.Start()
        Console.WriteLine("Listening on http://localhost:" & args(0) & "/services/WebDAV.aspx")
        Do
            Dim context As HttpListenerContext = listener.GetContext()
            Dim reply As JObject
            Try
                If Not context.Request.Url.AbsolutePath.Equals("/services/WebDAV.aspx", StringComparison.OrdinalIgnoreCase) Then
                    Throw New FileNotFoundException("No page at " & context.Request.Url.AbsolutePath)
                End If
                Dim form As Collections.Specialized.NameValueCollection
                Using reader As New StreamReader(context.Request.InputStream, Text.Encoding.UTF8)
                    form = HttpUtility.ParseQueryString(reader.ReadToEnd())
                End Using
                reply = handle(form("m"), JObject.Parse(If(form("params"), "{}")), tokenCompanyKey(form("a")))
            Catch ex As Exception
                context.Response.StatusCode = 500
                reply = New JObject(New JProperty("error", ex.Message))
            End Try
            Dim body() As Byte = Text.Encoding.UTF8.GetBytes(reply.ToString(Newtonsoft.Json.Formatting.None))
            context.Response.ContentType = "application/json"
            context.Response.OutputStream.Write(body, 0, body.Length)
            context.Response.Close()
        Loop
    End Sub

    ''' <summary>
    ''' The token is the encrypted "userKey|companyKey"; no token gives company 0.
    ''' </summary>
    Private Function tokenCompanyKey(token As String) As Long
        If String.IsNullOrEmpty(token) Then Return 0
        Return CLng(New WebDAVConfig.Utilities().Decrypt(token, True).Split("|"c)(1))
    End Function

    Private Function handle(method As String, p As JObject, companyKey As Long) As JObject
        Dim company As JObject = findCompany(companyKey)
        Select Case method
            Case "testConnection"
                Return New JObject(New JProperty("success", "true"))
            Case "getConversionCompanies"
                Return table(conversionCompanies().Where(Function(c) num(c, "UsingWebDav") = num(p, "usingWebDav")).Select(Function(c) pick(c, "CompanyKey")))
            Case "getConversionData"
                Return New JObject(New JProperty("data", New JObject(
                    New JProperty("folders", New JArray(rows(company, "folders"))),
                    New JProperty("security", New JArray(rows(company, "security"))),
                    New JProperty("files", New JArray(rows(company, "files"))),
                    New JProperty("attachments", New JArray(rows(company, "attachments"))))))
            Case "getProjects"
                Return table(rows(company, "projects").Select(Function(r) pick(r, "ProjectNumber", "ProjectName")))
            Case "getAttList"
                Return table(rows(company, "attachments").Select(Function(r) pick(r, "AttachmentKey", "FileName", "Path")))
            Case "getSafeClientNames"
                Return safeNames("clientRow", rows(findCompany(num(p, "ownerCompanyKey")), "clients").FirstOrDefault(Function(r) same(r, "CustomerID", p, "clientID")), "WebDavClientID", "CustomerID", "WebDavCompanyName", "CompanyName")
            Case "getSafeProjectNames"
                Return safeNames("projectRow", rows(findCompany(num(p, "companyKey")), "projects").FirstOrDefault(Function(r) same(r, "ProjectNumber", p, "projectNumber")), "WebDavProjectNumber", "ProjectNumber", "WebDavProjectName", "ProjectName")

            Case "setProjectArchive"
                For Each r In allRows("projects").Where(Function(x) num(x, "ProjectKey") = num(p, "projectKey"))
                    r("FilesArchived") = 1
                Next
            Case "updateFolderPath"
                For Each r In allRows("folders").Where(Function(x) num(x, "FolderKey") = num(p, "folderKey"))
                    r("WebDavPath") = p("webDAVPath")
                    r("WebDavRelativePath") = p("webDAVRelativePath")
                Next
            Case "updateSecurityFromConversion"
                ' A new WebDAV security row, whose key is then written onto the folder's security
                ' rows that carry the old entity name and the entity key.
                Dim key As Long = allRows("webDavSecurity").Select(Function(x) num(x, "WebDavSecurityKey")).DefaultIfEmpty(0).Max() + 1
                Dim row As New JObject(New JProperty("WebDavSecurityKey", key))
                For Each prop In p.Properties.Where(Function(x) x.Name <> "folderKey" AndAlso x.Name <> "oldEntity")
                    row.Add(prop.Name, prop.Value)
                Next
                If company("webDavSecurity") Is Nothing Then company("webDavSecurity") = New JArray
                CType(company("webDavSecurity"), JArray).Add(row)
                For Each r In allRows("security").Where(Function(x) num(x, "FolderKey") = num(p, "folderKey") AndAlso same(x, "Entity", p, "oldEntity") AndAlso num(x, "EntityKey") = num(p, "entityKey"))
                    r("WebDavSecurityKey") = key
                Next
            Case "initSecurityFromConversion", "updateLinks", "finalizeConversion"
                ' The server's own work; the stand-in records that it ran and for which company.
                If data("calls") Is Nothing Then data("calls") = New JArray
                CType(data("calls"), JArray).Add(New JObject(New JProperty("method", method), New JProperty("companyKey", companyKey), New JProperty("params", p)))
            Case "updateFileForConversion"
                For Each r In allRows("files").Where(Function(x) num(x, "FileKey") = num(p, "fileKey"))
                    If field(p, "webDavPath").Length > 0 Then r("WebDavPath") = p("webDavPath") Else r("WebDavConversionLog") = p("conversionLog")
                Next
            Case "updateAttachmentForConversion"
                For Each r In allRows("attachments").Where(Function(x) num(x, "AttachmentKey") = num(p, "attachmentKey"))
                    If field(p, "path").Length > 0 Then r("Path") = p("path") Else r("WebDavConversionLog") = p("conversionLog")
                Next
            Case "updateAttachmentFileName"
                For Each r In allRows("attachments").Where(Function(x) num(x, "AttachmentKey") = num(p, "attachmentKey"))
                    r("FileName") = p("fileName")
                Next
            Case "activateWebDavFromConversion"
                Dim targets = If(num(p, "activateCompanyKey") = 0, conversionCompanies(), companies().Where(Function(c) num(c, "CompanyKey") = num(p, "activateCompanyKey")))
                For Each c In targets
                    c("UsingWebDav") = If(field(p, "setActive") = "True", 1, 0)
                Next
            Case "setAttSize"
                Dim matches = rows(company, "attachments").Where(Function(r) same(r, "Path", p, "path")).ToList
                For Each r In matches
                    r("Size") = num(p, "size")
                    r("DateAdded") = p("dateAdded")
                Next
                save()
                Return New JObject(New JProperty("attExists", matches.Count > 0))
            Case Else
                Throw New ArgumentException("Unknown method: " & method)
        End Select
        save()
        Return New JObject(New JProperty("success", "true"))
    End Function

    ''' <summary>
    ''' The found row's ID and name, made safe for a folder name, as {rowName: {safe ID field,
    ''' safe name field}}; no row when none was found. Fields: safe ID, ID, safe name, name.
    ''' </summary>
    Private Function safeNames(rowName As String, found As JObject, ParamArray fields() As String) As JObject
        If found Is Nothing Then Return New JObject
        Return New JObject(New JProperty(rowName, New JObject(
            New JProperty(fields(0), WebDAVConfig.Conversion.safeFileName(field(found, fields(1)))),
            New JProperty(fields(2), WebDAVConfig.Conversion.safeFileName(field(found, fields(3)))))))
    End Function

    Private Sub save()
        File.WriteAllText(dataFile, data.ToString())
    End Sub

    Private Function companies() As IEnumerable(Of JObject)
        Return data("companies").Cast(Of JObject)
    End Function

    Private Function findCompany(key As Long) As JObject
        Return companies().FirstOrDefault(Function(c) num(c, "CompanyKey") = key)
    End Function

    ''' <summary>
    ''' Active, unlocked companies without an owner company, as getCompanies' SQL selects them.
    ''' </summary>
    Private Function conversionCompanies() As IEnumerable(Of JObject)
        Return companies().Where(Function(c) num(c, "Active") = 1 AndAlso num(c, "Locked") = 0 AndAlso field(c, "OwnerCompanyKey").Length = 0)
    End Function

    Private Function rows(company As JObject, name As String) As IEnumerable(Of JObject)
        If company Is Nothing OrElse company(name) Is Nothing Then Return New JObject() {}
        Return company(name).Cast(Of JObject)
    End Function

    Private Function allRows(name As String) As IEnumerable(Of JObject)
        Return companies().SelectMany(Function(c) rows(c, name))
    End Function

    Private Function table(items As IEnumerable(Of JObject)) As JObject
        Return New JObject(New JProperty("data", New JObject(New JProperty("table", New JArray(items)))))
    End Function

    Private Function pick(row As JObject, ParamArray names() As String) As JObject
        Return New JObject(names.Select(Function(n) New JProperty(n, row(n))))
    End Function

    Private Function field(o As JObject, name As String) As String
        If o(name) Is Nothing Then Return ""
        Return o(name).ToString
    End Function

    ''' <summary>
    ''' A missing, null or blank value counts as 0, as ISNULL(value, 0) does.
    ''' </summary>
    Private Function num(o As JObject, name As String) As Long
        If field(o, name).Length = 0 Then Return 0
        Return CLng(field(o, name))
    End Function

    Private Function same(row As JObject, name As String, p As JObject, param As String) As Boolean
        Return String.Equals(field(row, name), field(p, param), StringComparison.OrdinalIgnoreCase)
    End Function

End Module
