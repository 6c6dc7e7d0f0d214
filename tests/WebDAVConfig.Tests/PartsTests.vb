''' <summary>
''' The parts that the jobs rest on.
''' </summary>
Public Class PartsTests

    <Fact>
    Public Sub FolderExistsMakesAMissingFolderOnlyWhenAsked()
        Dim u As New Utilities
        ' A GUID in "N" form gives a folder name unique to this run, so the test never touches
        ' existing folders.
        Dim folder As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid.ToString("N"))
        Dim nested As String = Path.Combine(folder, "a", "b")
        ' Without the second argument a missing folder reports False and nothing is created.
        Assert.False(u.FolderExists(nested))
        Assert.False(Directory.Exists(nested))
        ' With True the whole nested chain "a\b" is created and True is returned.
        Assert.True(u.FolderExists(nested, True))
        Assert.True(Directory.Exists(nested))
        ' A file named "file" blocks any folder beneath it. FolderExists must then return False
        ' even when asked to create.
        File.WriteAllText(Path.Combine(folder, "file"), "")
        Assert.False(u.FolderExists(Path.Combine(folder, "file", "c"), True))
        Directory.Delete(folder, True)
    End Sub

    ''' <summary>
    ''' In database mode the rows come through RemoteObjectRequest, keyed by column name as the
    ''' service's rows are.
    ''' </summary>
    <Fact>
    Public Sub DatabaseRowsLoadLikeServiceRows()
        ' The columns mirror the folder rows. Row 1 has a null parent and Active 0, and row 2 has
        ' parent 1 and a null Active.
        Dim table As New DataTable
        table.Columns.Add("FolderKey", GetType(Long))
        table.Columns.Add("ParentFolderKey", GetType(Long))
        table.Columns.Add("FolderName", GetType(String))
        table.Columns.Add("Active", GetType(Integer))
        table.Rows.Add(1, DBNull.Value, "P100", 0)
        table.Rows.Add(2, 1, "Drawings", DBNull.Value)
        Dim ro As New RemoteObjectRequest
        Dim data As New ConversionData
        data.setFolders(ro.getArrayFromDataTable(table))
        ' The child's relative path is "Drawings" alone, without its parent "P100".
        Assert.Equal("Drawings", data.getFolder(2).webDavRelativePath)
        Assert.False(data.getFolder(1).active)
        ' A null Active reads as active, while 0 reads as inactive.
        Assert.True(data.getFolder(2).active)
        Assert.Null(ro.buildASObjectFromDataRow(Nothing))
    End Sub

    ''' <summary>
    ''' Arrays inside arrays stay whole, and numbers are written with a dot in any culture.
    ''' </summary>
    <Fact>
    Public Sub JsonKeepsNestedArraysAndWritesNumbersInAnyCulture()
        Dim ser As New WJsonSerializer
        ' Keys may be unquoted. "a" has two elements, the inner array [1, 2] and 3, and whole
        ' numbers come back as Long.
        Dim o As Hashtable = ser.DeserializeObject("{a: [[1, 2], 3], b: 4}")
        Assert.Equal(2, o("a").Length)
        Assert.Equal(2, o("a")(0).Length)
        Assert.Equal(3L, o("a")(1))
        Dim table As New DataTable
        table.Columns.Add("Qty", GetType(Double))
        table.Rows.Add(1.5)
        ' The thread culture is switched to German, whose decimal separator is a comma. The
        ' Finally block restores it so later tests are unaffected.
        Dim culture As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
        Try
            Assert.Equal("Qty=1.5", ser.SerializeField(table.Rows(0), "Qty"))
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = culture
        End Try
    End Sub

    <Fact>
    Public Sub LinkWithoutQueryStringGoesToThePage()
        Assert.Equal("javascript:checkDirty('page.aspx');", New Utilities().BuildLink("page.aspx", "", True))
    End Sub

    ''' <summary>
    ''' Hex for the stored password and the service token, Base64 otherwise; blank stays blank.
    ''' </summary>
    <Fact>
    Public Sub EncryptionReversesInBothForms()
        Dim u As New Utilities
        ' True selects the hex form, which must consist of uppercase hex digits only.
        Dim hex As String = u.Encrypt("-318|100", True)
        Assert.Matches("^[0-9A-F]+$", hex)
        Assert.Equal("-318|100", u.Decrypt(hex, True))
        ' A non-ASCII character must round-trip through the Base64 form.
        Dim base64 As String = u.Encrypt("pässword", False)
        Assert.NotEqual("pässword", base64)
        Assert.Equal("pässword", u.Decrypt(base64, False))
        Assert.Equal("", u.Encrypt("", True))
        ' Decrypt still works after Dispose.
        u.Dispose()
        Assert.Equal("-318|100", u.Decrypt(hex, True))
    End Sub

End Class
