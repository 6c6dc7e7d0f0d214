' Shared helpers for the web application, built around turning loose values (Nothing, DBNull,
' text) into typed results with fallbacks. OverrideNull hands everything except DBNull to
' OverrideBlank, and the class's own Replace also ends in OverrideBlank, so most string helpers
' here strip script blocks as a side effect. Built on these are SQL literal builders and
' scrubbing, HTML and JavaScript text helpers, calendar ranges, XML node editing, file and folder
' helpers, query-string encryption and an HTTP POST helper. The instance holds two fields: an
' Encryptor created on first use and released by Dispose, and the certificate policy object that
' httpPostXML registers for the whole process. Option Compare Text makes = and Select Case string
' comparisons case-insensitive throughout, while String methods such as Replace, Contains and
' EndsWith stay case-sensitive.
Option Compare Text

Imports System.Configuration
Imports System.IO
Imports System.Text
Imports System.Web
Imports System.Xml

Partial Public Class Utilities

    ''' <summary>
    ''' Created on the first Encrypt or Decrypt call and shared by both; Dispose releases it and
    ''' clears the field, so a later call simply builds a new one.
    ''' </summary>
    Private enc As Encryptor

    ''' <summary>
    ''' Selector for DateRange; each member picks one calendar window computed from the current
    ''' date.
    ''' </summary>
    Public Enum Range
        ThisYear = 1
        ThisMonth = 2
        ThisWeek = 3
        Today = 4
        LastYear = 5
        LastMonth = 6
        LastWeek = 7
        YearToDate = 8
        MonthToDate = 9
    End Enum

    ''' <summary>
    ''' Its CheckValidationResult is registered by httpPostXML as the process-wide certificate
    ''' check, so this one instance serves every request made through that method.
    ''' </summary>
    Private certPolicy As New CertAllPolicy

    ''' <summary>
    ''' Returns 1 only when OverrideNull, given a False fallback, yields a true value; DBNull takes
    ''' the fallback and so gives 0.
    ''' </summary>
    Public Function BoolToDB(ByVal oValue As Object) As Int16

        If OverrideNull(oValue, False) Then
            Return 1
        End If

        Return 0

    End Function

    ''' <summary>
    ''' Calling it again, or before any encryption has happened, does nothing because the field is
    ''' checked for Nothing first.
    ''' </summary>
    Public Sub Dispose()

        If Not (IsNothing(enc)) Then
            enc.Dispose()
        End If

        enc = Nothing

    End Sub

    ''' <summary>
    ''' Prepares text for a single-quoted JavaScript string. In the default mode both single and
    ''' double quotes become a backslash plus a single quote, so He said "hi" turns into He said
    ''' \'hi\'; with bReplaceByBlank the quotes are dropped instead. Semicolons are always removed
    ''' and CRLF becomes &lt;br&gt;. Each step goes through the class's Replace, so DBNull or
    ''' Nothing yields an empty string and script blocks are stripped along the way.
    ''' </summary>
    Public Function JSSafe(ByVal oVal As Object, Optional ByVal bReplaceByBlank As Boolean = False) As String

        If bReplaceByBlank = True Then
            JSSafe = Replace(OverrideNull(oVal), "'", "")
            JSSafe = Replace(JSSafe, """", "")
        Else
            JSSafe = Replace(OverrideNull(oVal), "'", "\'")
            JSSafe = Replace(JSSafe, """", "\'")
        End If

        JSSafe = Replace(JSSafe, ";", "")
        JSSafe = Replace(JSSafe, vbCrLf, "<br>")

    End Function
    ''' <summary>
    ''' Creates the file or overwrites it completely, writing UTF-8 text; the Using block closes the
    ''' file even if Write throws.
    ''' </summary>
    Public Sub WriteToFile(sPath As String, sText As String)

        Using sWrite As New StreamWriter(sPath)
            sWrite.Write(sText)
        End Using

    End Sub

    ''' <summary>
    ''' Shadows the Visual Basic Replace inside this class, so every unqualified Replace call here
    ''' lands on it. Nothing and DBNull give an empty string; otherwise String.Replace does an
    ''' ordinal, case-sensitive swap regardless of Option Compare Text. The result then passes
    ''' through OverrideBlank, which removes script blocks, so this is not a pure substitution.
    ''' </summary>
    Public Function Replace(ByVal Search As Object, ByVal SearchFor As String, ByVal ReplaceWith As String) As String

        If Search Is Nothing Then Return ""
        If IsDBNull(Search) Then Return ""

        Return OverrideBlank(Search.ToString.Replace(SearchFor, ReplaceWith))

    End Function
    ''' <summary>
    ''' Nothing, DBNull and anything IsDate rejects all give an empty string. In the default pattern
    ''' the slashes are replaced by the current culture's date separator, and MM and dd keep leading
    ''' zeros.
    ''' </summary>
    Public Function ShortDate(ByVal sVal As Object, Optional ByVal FormatString As String = "MM/dd/yyyy") As String

        If IsNothing(sVal) Then Return ""
        If IsDBNull(sVal) Then Return ""

        If IsDate(sVal) Then
            Return Format(CDate(sVal), FormatString)
        End If

        Return ""

    End Function

    ''' <summary>
    ''' HTML-encodes only when a Server object is passed; the call is late-bound, so any object with
    ''' an HTMLEncode method works. Encoding runs before CRLF becomes &lt;br&gt;, which keeps the
    ''' inserted tags from being escaped.
    ''' </summary>
    Public Function ToHTML(ByVal val As Object, Optional ByVal Server As Object = Nothing) As String

        ToHTML = OverrideBlank(val)

        If Not (IsNothing(Server)) Then ToHTML = Server.HTMLEncode(ToHTML)

        ToHTML = Replace(ToHTML, vbCrLf, "<br>")

    End Function

    ''' <summary>
    ''' Builds the single pair that BuildLink appends: the whole plain query string, such as
    ''' id=5&amp;mode=edit, is encrypted as one value under the QS key, in hex form by default.
    ''' </summary>
    Public Function EncryptQS(ByVal sQueryString As String) As String

        Return "QS=" + Encrypt(sQueryString)

    End Function

    ''' <summary>
    ''' Passes the value, a fixed key literal and the Hex flag to the shared Encryptor.
    ''' </summary>
    Public Function Encrypt(ByVal sVal As String, Optional ByVal Hex As Boolean = True) As String

        If enc Is Nothing Then enc = New Encryptor

        Encrypt = enc.Encrypt(sVal, "ENCRYPTION_KEY_PLACEHOLDER", Hex)

    End Function

    ''' <summary>
    ''' Uses the same Encryptor field and the same key literal as Encrypt, passing the Hex flag
    ''' through unchanged.
    ''' </summary>
    Public Function Decrypt(ByVal sVal As String, Optional ByVal Hex As Boolean = True) As String

        If enc Is Nothing Then enc = New Encryptor

        Decrypt = enc.Decrypt(sVal, "ENCRYPTION_KEY_PLACEHOLDER", Hex)

    End Function

    ''' <summary>
    ''' With an empty sQS the bare page name is returned, such as Edit.aspx; otherwise it becomes
    ''' Edit.aspx?QS= followed by the encrypted text. AddCheckDirty wraps the link in a javascript:
    ''' URL calling checkDirty, which the page must define for the link to work.
    ''' </summary>
    Public Function BuildLink(ByVal sPageName As String, ByVal sQS As String, Optional ByVal AddCheckDirty As Boolean = False) As String

        Dim sLink As String = sPageName

        If Len(sQS) > 0 Then
            sLink = sPageName + "?" + EncryptQS(sQS)
        End If

        If AddCheckDirty Then Return "javascript:checkDirty('" + sLink + "');"

        Return sLink

    End Function

    ''' <summary>
    ''' Works on a copy of the underlying table, so the caller's view, its RowFilter and its sort
    ''' are neither used nor changed; sFilter must be a DataView RowFilter expression. Each cell
    ''' goes through OverrideNull with a Double fallback, so DBNull and non-numeric cells count as 0
    ''' and every value is rounded to two decimals before it is added: 12.3456 adds 12.35.
    ''' </summary>
    Public Function TotalField(ByVal sFilter As String, ByVal dv As DataView, ByVal sField As String) As Double
        'return total in field sField for rows that match sFilter


        Dim dvCalc As DataView = dv.Table.Copy.DefaultView
        Dim drv As DataRowView

        TotalField = 0

        dvCalc.RowFilter = sFilter

        If dvCalc.Count > 0 Then
            For Each drv In dvCalc
                TotalField += OverrideNull(drv(sField), 0.0)
            Next
        End If

    End Function

    ''' <summary>
    ''' Each random hex digit is doubled, so digits A, 3 and F give #AA33FF; only 4096 distinct
    ''' colors can come out.
    ''' </summary>
    Public Function RandomWebColor() As String

        Dim red As String
        Dim blue As String
        Dim green As String

        red = GenerateRandomWebChar()
        green = GenerateRandomWebChar()
        blue = GenerateRandomWebChar()

        RandomWebColor = "#" & red & red & green & green & blue & blue

    End Function

    ''' <summary>
    ''' A new Random is built per call and seeded from the system clock; the 12 ms pause spaces out
    ''' those clock-based seeds so the three calls from RandomWebColor do not all repeat one digit.
    ''' </summary>
    Private Function GenerateRandomWebChar() As String

        Dim oRnd As New Random
        Dim iRnd As Integer

        iRnd = oRnd.Next(0, 16)

        System.Threading.Thread.Sleep(12)

        ' Next(0, 16) excludes 16, so these cases cover every possible value and one uppercase hex
        ' digit is always returned.
        Select Case iRnd
            Case 0 To 9
                GenerateRandomWebChar = Convert.ToString(iRnd)
            Case 10
                GenerateRandomWebChar = "A"
            Case 11
                GenerateRandomWebChar = "B"
            Case 12
                GenerateRandomWebChar = "C"
            Case 13
                GenerateRandomWebChar = "D"
            Case 14
                GenerateRandomWebChar = "E"
            Case 15
                GenerateRandomWebChar = "F"
        End Select

    End Function


    ''' <summary>
    ''' Parts are not zero-padded: month 3 and day 5 appear as 3 and 5 after the year, so the text
    ''' is not fixed-width.
    ''' </summary>
    Function getSQLDate(ByVal inDate As Date) As String

        ' Creates date string of YYYY/MM/DD
        ' Using separate month/day/year vars in case some other format is desired

        Dim strMonth As String = inDate.Month.ToString

        Dim strDay As String = inDate.Day.ToString

        Dim strYear As String = inDate.Year.ToString


        Dim strDate As String = strYear & "/" & strMonth & "/" & strDay

        Return strDate

    End Function


    ''' <summary>
    ''' Produces text such as " AND OrderDate BETWEEN 'start' AND 'end'" with a leading space, ready
    ''' to append to an existing WHERE clause; AddAnd adds the AND connector. FieldName is inserted
    ''' as given, and only the date parts are written, so any time of day on either date is dropped.
    ''' </summary>
    Function getSQLDateRange(ByVal StartDate As Date, ByVal EndDate As Date, ByVal FieldName As String, Optional ByVal AddAnd As Boolean = False) As String
        ' creates a date range condition for passed in fieldname

        Dim strStartDate As String = "'" & getSQLDate(StartDate) & "'"
        Dim strEndDate As String = "'" & getSQLDate(EndDate) & "'"

        Dim strWhereClause As String = ""

        If AddAnd Then
            strWhereClause = strWhereClause & " AND"
        End If

        strWhereClause = strWhereClause & " " & FieldName & " BETWEEN " & strStartDate & " AND " & strEndDate

        Return strWhereClause

    End Function
    ''' <summary>
    ''' A Range outside the listed cases leaves both ByRef dates untouched. The month-first strings
    ''' below are converted to Date with the current culture's parsing, so they read as month/day
    ''' only where that culture puts the month first.
    ''' </summary>
    Public Sub DateRange(ByVal Range As Range, ByRef StartDate As Date, ByRef EndDate As Date)

        'fills StartDate and EndDate with StartDate and End date for selected Range
        Select Case Range
            ' Adding a year and then stepping back one day lands on the last day of the range; the
            ' same pattern gives the month end for ThisMonth and LastMonth.
            Case Utilities.Range.ThisYear
                StartDate = "1/1/" & Now.Year.ToString
                EndDate = StartDate.AddYears(1)
                EndDate = EndDate.AddDays(-1)
            Case Utilities.Range.ThisMonth
                StartDate = Now.Month & "/1/" & Now.Year
                EndDate = StartDate.AddMonths(1)
                EndDate = EndDate.AddDays(-1)
            Case Utilities.Range.ThisWeek
                ' Weekday with Sunday first returns 1 for Sunday through 7 for Saturday, so moving
                ' back one less than that reaches this week's Sunday: on a Wednesday (4) the start
                ' moves back 3 days. The end is the following Sunday, seven days later, unlike the
                ' month and year cases, which end on their last day.
                StartDate = Today.AddDays(-1 * Weekday(Today, FirstDayOfWeek.Sunday) + 1)
                EndDate = StartDate.AddDays(7)
            Case Utilities.Range.Today
                StartDate = Today
                EndDate = Today
            Case Utilities.Range.LastYear
                StartDate = "1/1/" & Now.Year - 1
                EndDate = StartDate.AddYears(1)
                EndDate = EndDate.AddDays(-1)
            Case Utilities.Range.LastMonth
                ' January has no month 0, so last month becomes December of the previous year.
                If Now.Month = 1 Then
                    StartDate = "12/1/" & Now.Year - 1
                Else
                    StartDate = Now.Month - 1 & "/1/" & Now.Year
                End If
                EndDate = StartDate.AddMonths(1)
                EndDate = EndDate.AddDays(-1)
            Case Utilities.Range.LastWeek
                ' Moving back weekday plus 6 days reaches the previous week's Sunday: on a
                ' Wednesday (4) that is 10 days back, and the end, seven days on, is this week's
                ' Sunday.
                StartDate = Today.AddDays(-1 * Weekday(Today, FirstDayOfWeek.Sunday) - 6)
                EndDate = StartDate.AddDays(7)
            ' Starts on the first day of the current year and ends today; MonthToDate below does
            ' the same from the first of the month.
            Case Utilities.Range.YearToDate
                StartDate = "1/1/" & Now.Year.ToString
                EndDate = Today
            Case Utilities.Range.MonthToDate
                StartDate = Now.Month & "/1/" & Now.Year
                EndDate = Today
        End Select

    End Sub

    ''' <summary>
    ''' Same windows as the Date overload, returned as short date strings in the current culture. A
    ''' Range outside the listed cases leaves the local dates at their default, so both strings hold
    ''' that default formatted rather than the caller's old values.
    ''' </summary>
    Public Sub DateRange(ByVal Range As Range, ByRef sStartDate As String, ByRef sEndDate As String)

        Dim StartDate As Date
        Dim EndDate As Date

        DateRange(Range, StartDate, EndDate)

        sStartDate = StartDate.ToShortDateString
        sEndDate = EndDate.ToShortDateString

    End Sub
    ''' <summary>
    ''' In MultiLine mode the bytes are read line by line, which turns CR, LF or CRLF endings into
    ''' CRLF and adds one after the last line as well: bytes for a, LF, b come back as a CRLF b
    ''' CRLF. The StreamReader also drops a leading byte order mark. Otherwise the bytes are decoded
    ''' as UTF-8 as they are.
    ''' </summary>
    Public Function ByteString(Value() As Byte, Optional ByVal MultiLine As Boolean = False) As String

        If MultiLine Then
            Dim oStream As New MemoryStream(Value)
            Dim oReader As New StreamReader(oStream)
            Dim sb As New StringBuilder
            Dim sLine As String = ""

            ' sLine starts as an empty string only so the loop is entered; ReadLine returns
            ' Nothing at the end of the stream, which ends it.
            While Not IsNothing(sLine)
                sLine = oReader.ReadLine
                If Not IsNothing(sLine) Then sb.Append(sLine + vbCrLf)
            End While

            oReader.Close()
            Return sb.ToString

        End If

        Dim oASCII As New UTF8Encoding

        Return oASCII.GetString(Value)


    End Function
    ''' <summary>
    ''' Reverse of the single-line ByteString: encodes the text as UTF-8 bytes without a byte order
    ''' mark.
    ''' </summary>
    Public Function ByteString(ByVal Value As String) As Byte()

        Dim oASCII As New UTF8Encoding

        Return oASCII.GetBytes(Value)


    End Function
    ''' <summary>
    ''' Joins Prefix and Line onto BaseString and puts LinePrefix between them only when BaseString
    ''' already has text: x, "- " and y give x&lt;br&gt;- y, while an empty base gives "- y". An
    ''' empty Line returns BaseString unchanged, so no stray separator appears.
    ''' </summary>
    Public Function AppendText(ByVal BaseString As String, ByVal Prefix As String, ByVal Line As String, Optional ByVal LinePrefix As String = "<br>", Optional ByVal LineEnd As String = "") As String

        If Len(Line) = 0 Then Return BaseString

        If Len(BaseString) > 0 Then
            If Len(Line) > 0 Then
                BaseString = BaseString + LinePrefix + Prefix + Line + LineEnd
            End If
        Else
            BaseString = Prefix + Line + LineEnd
        End If

        Return BaseString

    End Function
    ''' <summary>
    ''' Any parse failure, including Nothing input, is caught and gives the default Guid value
    ''' instead of an exception.
    ''' </summary>
    Public Function cGUID(ByVal sGUID As String) As Guid

        Dim lGUID As Guid
        Try
            lGUID = New Guid(sGUID)
        Catch ex As Exception
            lGUID = Nothing
        End Try

        Return lGUID

    End Function

    ''' <summary>
    ''' Returns the standard hyphenated form in upper case.
    ''' </summary>
    Public Function cGUID(ByVal gGUID As Guid) As String

        Return gGUID.ToString.ToUpper

    End Function

    ''' <summary>
    ''' Chosen when the argument is typed Object; Nothing gives an empty string and anything else
    ''' gives its ToString in upper case, so a boxed Guid produces the same text as the Guid
    ''' overload.
    ''' </summary>
    Public Function cGUID(ByVal gGUID As Object) As String

        If gGUID Is Nothing Then Return ""

        Return gGUID.ToString.ToUpper

    End Function

    ''' <summary>
    ''' Appends a new random GUID in its hyphenated lower-case form, so the result is the prefix
    ''' plus 36 characters.
    ''' </summary>
    Public Function UniqueName(Optional sPrefix As String = "")

        Return sPrefix & System.Guid.NewGuid.ToString()

    End Function

    ''' <summary>
    ''' FileInfo.Exists is False for directories and for paths that cannot be reached, so only
    ''' accessible files report True.
    ''' </summary>
    Public Function FileExists(ByVal sFilePath As String) As Boolean

        Dim oFileInfo As New FileInfo(sFilePath)

        Return oFileInfo.Exists

    End Function

    ''' <summary>
    ''' A path that FolderExists rejects gives 0 instead of an exception; otherwise the recursive
    ''' DirectoryInfo overload does the counting.
    ''' </summary>
    Public Function FolderSize(ByVal path As String) As Long

        If Not FolderExists(path, False) Then Return 0

        Dim di As New System.IO.DirectoryInfo(path)

        Return Me.FolderSize(di)

    End Function

    ''' <summary>
    ''' Adds the length of every file in this folder and then recurses into each subfolder, so the
    ''' total covers the whole tree in bytes. An access error from GetFiles or GetDirectories
    ''' propagates to the caller.
    ''' </summary>
    Public Function FolderSize(ByVal di As System.IO.DirectoryInfo) As Long

        Dim len As Long = 0

        Dim fi As System.IO.FileInfo
        Dim diA As System.IO.DirectoryInfo()
        Dim diSub As System.IO.DirectoryInfo

        ' Add file sizes.
        Dim aryFi As System.IO.FileInfo() = di.GetFiles
        For Each fi In aryFi
            len = len + fi.Length
        Next

        diA = di.GetDirectories
        For Each diSub In diA
            len = len + FolderSize(diSub)
        Next

        Return len

    End Function

    ''' <summary>
    ''' Appends EndingString only when it is missing: logs becomes logs\ and logs\ stays as it is.
    ''' String.EndsWith is not affected by Option Compare Text.
    ''' </summary>
    Public Function EndsWith(ByVal sString As String, Optional ByVal EndingString As String = "\") As String

        If IsNothing(sString) Then Return ""

        If sString.EndsWith(EndingString) Then
            Return sString
        End If

        Return sString + EndingString

    End Function
    ''' <summary>
    ''' Mid is 1-based, so starting at index + 2 skips the separator itself: in a\b.txt the last
    ''' backslash is at index 1, and Mid from 3 gives b.txt. Only backslashes count as separators,
    ''' and Nothing input throws.
    ''' </summary>
    Public Function FileName(ByVal FullName As String) As String

        Dim lSpot As Int32


        lSpot = FullName.LastIndexOf("\")

        If lSpot = -1 Then Return FullName

        Return Mid(FullName, lSpot + 2)

    End Function

    ''' <summary>
    ''' Takes Object so that DBNull and Nothing map to an empty string; LastIndexOf is then called
    ''' late-bound. archive.tar.gz gives gz, a name with no dot gives an empty string, and a
    ''' trailing dot also gives an empty string because Mid then starts past the end.
    ''' </summary>
    Public Function FileExtension(ByVal FullName As Object) As String

        If FullName Is Nothing Then Return ""
        If IsDBNull(FullName) Then Return ""

        Dim lSpot As Int32

        If Len(FullName) = 0 Then Return ""

        lSpot = FullName.LastIndexOf(".")

        If lSpot = -1 Then Return ""

        Return Mid(FullName, lSpot + 2)

    End Function
    ''' <summary>
    ''' Turns Nothing, and values whose text is empty, into DBNull for parameter use; anything else,
    ''' including whitespace or zero, is returned unchanged.
    ''' </summary>
    Public Function DBValue(ByVal oValue As Object) As Object

        If IsNothing(oValue) Then
            Return DBNull.Value
        End If

        If Len(oValue.ToString()) = 0 Then
            Return DBNull.Value
        End If

        Return oValue

    End Function

    'Overloaded function
    Public Function DBValue(ByVal oValue As Object, ByVal AltNullVal As Long) As Object

        ' This overload also treats AltNullVal as null. The comparison below is late-bound and
        ' numeric, so with AltNullVal -1 both "-1" and -1 give DBNull, while text that cannot
        ' convert to a number throws InvalidCastException there.
        If IsNothing(oValue) Then
            Return DBNull.Value
        End If

        If Len(oValue.ToString()) = 0 Then
            Return DBNull.Value
        End If

        If oValue = AltNullVal Then
            Return DBNull.Value
        End If

        Return oValue

    End Function
    ''' <summary>
    ''' Because oValue is a Long, only the NullEquivalent test decides the result: 0 with
    ''' NullEquivalent 0 gives DBNull, and any other number is returned boxed.
    ''' </summary>
    Public Function DBValue(ByVal oValue As Long, ByVal NullEquivalent As Long) As Object

        If IsNothing(oValue) Then
            Return DBNull.Value
        End If

        If Len(oValue.ToString()) = 0 Then
            Return DBNull.Value
        End If

        If oValue = NullEquivalent Then
            Return DBNull.Value
        End If

        Return oValue

    End Function

    ''' <summary>
    ''' Only values that IsDate accepts pass; the original value is returned unconverted, so date
    ''' text stays text for the database to parse.
    ''' </summary>
    Public Function DBDateValue(ByVal value As Object) As Object

        If Not (IsDate(value)) Then
            Return DBNull.Value
        End If

        Return value

    End Function


    ''' <summary>
    ''' Text such as True fails IsNumeric and gives 0. Numeric values go through the Int64
    ''' OverrideNull, which rounds with CLng, and the result is then narrowed to Int16: 2.6 gives 3,
    ''' while 40000 throws an overflow.
    ''' </summary>
    Public Function DBBoolValue(ByVal value As Object) As Int16
        'converts VB6 boolean values to SQL tiny int for saving 

        If IsNothing(value) Then
            Return 0
        End If

        If Len(value.ToString()) = 0 Then
            Return 0
        End If

        If Not (IsNumeric(value)) Then
            Return 0
        End If

        If TypeOf value Is Boolean Then
            If value = True Then Return 1 Else Return 0
        End If

        Return OverrideNull(value, 0)

    End Function
    ''' <summary>
    ''' Builds a SQL literal: Nothing, empty text or a value equal to NullEquivalent become NULL,
    ''' numeric values are written bare, and everything else is quoted after DBSafe. With
    ''' NullEquivalent 0, 0 gives NULL and 12 gives 12; the equality test is late-bound and numeric,
    ''' so text that is not a number throws there before the quoting step is reached.
    ''' </summary>
    Public Function SQLValue(ByVal oValue As Object, ByVal NullEquivalent As Long) As String

        If IsNothing(oValue) Then
            Return "NULL"
        End If

        If Len(oValue.ToString) = 0 Then
            Return "NULL"
        End If

        If oValue = NullEquivalent Then
            Return "NULL"
        End If

        If IsNumeric(oValue) Then
            Return oValue.ToString
        End If

        Return "'" & DBSafe(oValue.ToString) & "'"

    End Function
    ''' <summary>
    ''' Only the words true, false, yes and no are recognised, in any case; everything else gives
    ''' "0". For example, YES gives "1", while "1" gives "0".
    ''' </summary>
    Public Function SQLValueB(ByVal oValue As Object) As String
        'function to change VB boolean values to digit

        If IsNothing(oValue) Then
            Return "0"
        End If

        If Len(oValue.ToString) = 0 Then
            Return "0"
        End If

        If oValue.ToString.ToLower = "true" Then
            Return "1"
        End If

        If oValue.ToString.ToLower = "false" Then
            Return "0"
        End If

        If oValue.ToString.ToLower = "yes" Then
            Return "1"
        End If

        If oValue.ToString.ToLower = "no" Then
            Return "0"
        End If

        Return "0"

    End Function
    ''' <summary>
    ''' Same as the two-argument SQLValue without a null sentinel: 0 stays 0, and O'Brien becomes
    ''' 'O''Brien' through DBSafe; IsNumeric alone decides whether quotes are added.
    ''' </summary>
    Public Function SQLValue(ByVal oValue As Object) As String

        If IsNothing(oValue) Then
            Return "NULL"
        End If

        If Len(oValue.ToString) = 0 Then
            Return "NULL"
        End If

        If IsNumeric(oValue) Then
            Return oValue.ToString
        End If

        Return "'" & DBSafe(oValue.ToString) & "'"

    End Function
    ''' <summary>
    ''' By default numbers are quoted too, so 42 gives '42'; pass bForceToString as False to get 42
    ''' bare. Only single quotes are doubled here, without DBSafe's keyword handling, though the
    ''' class's Replace still strips script blocks.
    ''' </summary>
    Public Function SQLValueSafe(ByVal oValue As Object, Optional ByVal bForceToString As Boolean = True) As String
        'function to resolve the issue of SQLValue returning numeric values without quotes for numeric values

        If IsNothing(oValue) Then
            Return "NULL"
        End If

        If Len(oValue.ToString) = 0 Then
            Return "NULL"
        End If

        If IsNumeric(oValue) And Not (bForceToString) Then
            Return oValue.ToString
        End If

        Dim sTemp As String = oValue.ToString

        sTemp = Replace(sTemp, "'", "''")

        Return "'" & sTemp & "'"

    End Function
    ''' <summary>
    ''' Whitespace-only text counts as absent, so three spaces give False, while 0 or False give
    ''' True because their text is not empty.
    ''' </summary>
    Public Function ValueExists(ByVal sValue As Object) As Boolean

        If IsNothing(sValue) Then
            Return False
        End If

        If DBNull.Value.Equals(sValue) Then
            Return False
        End If

        If Len(sValue.ToString.Trim) = 0 Then
            Return False
        End If

        Return True

    End Function
    ''' <summary>
    ''' Application state takes precedence over configuration: a non-Nothing Application value is
    ''' returned as text, otherwise appSettings is read through AppSettingsReader. A missing key
    ''' makes GetValue throw, which gives an empty string; outside a request HttpContext.Current is
    ''' Nothing, and the outer Catch also returns an empty string.
    ''' </summary>
    Public Function GetAppSetting(ByVal sKey As String) As String

        Try

            If HttpContext.Current.Application(sKey) Is Nothing Then

                Dim sVal As String
                Dim appReader As New AppSettingsReader

                Try
                    sVal = appReader.GetValue(sKey, GetType(System.String))
                Catch
                    Return ""
                End Try

                Return sVal

            Else
                Return HttpContext.Current.Application(sKey)
            End If

        Catch
            Return ""
        End Try

    End Function

    ''' <summary>
    ''' Any non-Nothing argument counts as checked, whatever its value, so even the text off gives
    ''' 1.
    ''' </summary>
    Public Function CheckBoxDBVal(ByVal chkBox As Object) As Integer

        If IsNothing(chkBox) Then Return 0

        Return 1

    End Function
    ''' <summary>
    ''' Boolean twin of CheckBoxDBVal with the same presence-only rule.
    ''' </summary>
    Public Function CheckBoxBoolVal(ByVal chkBox As Object) As Boolean

        If IsNothing(chkBox) Then Return False

        Return True

    End Function

    ''' <summary>
    ''' Only numeric, non-zero values are True: 1, -1 and "2" give True, while yes, 0 and DBNull
    ''' give False.
    ''' </summary>
    Public Function DBBool(ByVal Val As Object) As Boolean

        If Val Is Nothing Then Return False
        If IsDBNull(Val) Then Return False
        If Not (IsNumeric(Val)) Then Return False
        If Val = 0 Then Return False

        Return True

    End Function
    ''' <summary>
    ''' Returns the HTML attribute word Checked on a match. val is trimmed but CompareValue is not,
    ''' and Option Compare Text makes the match case-insensitive, so " 1 " matches the default "1".
    ''' </summary>
    Public Function SetChecked(ByVal val As String, Optional ByVal CompareValue As String = "1") As String

        If val Is Nothing Then Return ""

        If val.Trim = CompareValue Then
            Return "Checked"
        End If

        Return ""

    End Function

    ''' <summary>
    ''' A missing list or key gives an empty string instead of Nothing.
    ''' </summary>
    Public Function ListValue(ByVal oList As Hashtable, ByVal sKey As String) As String

        If oList Is Nothing Then Return ""
        If oList(sKey) Is Nothing Then Return ""

        Return CType(oList(sKey), String)


    End Function
    ''' <summary>
    ''' Same rule for a SortedList, whose indexer also returns Nothing for an absent key.
    ''' </summary>
    Public Function ListValue(ByVal oList As SortedList, ByVal sKey As String) As String

        If oList Is Nothing Then Return ""
        If oList(sKey) Is Nothing Then Return ""

        Return CType(oList(sKey), String)


    End Function

    ''' <summary>
    ''' DatePart values are not zero-padded, so month 3 and day 5 add 35 after the year, and Format
    ''' with an empty pattern returns the text as built. In the DEVELOPMENT install the time down to
    ''' the second is appended, so the value changes every second; elsewhere it changes once a day.
    ''' The InstallLocation match ignores case.
    ''' </summary>
    Public Function GetFlashVersion() As String

        Dim sEnvironment As String = GetAppSetting("InstallLocation")
        Dim oNow As Date = Now

        Select Case UCase(sEnvironment)
            Case "DEVELOPMENT"
                Return Format(DatePart(DateInterval.Year, oNow) & DatePart(DateInterval.Month, oNow) & DatePart(DateInterval.Day, oNow) & DatePart(DateInterval.Hour, oNow) & DatePart(DateInterval.Minute, oNow) & DatePart(DateInterval.Second, oNow), "")
            Case Else
                Return Format(DatePart(DateInterval.Year, oNow) & DatePart(DateInterval.Month, oNow) & DatePart(DateInterval.Day, oNow), "")
        End Select


    End Function
    ''' <summary>
    ''' Maps a virtual path through the current request's server; outside a request
    ''' HttpContext.Current is Nothing and this throws.
    ''' </summary>
    Public Function MapPath(ByVal path As String) As String

        Dim oServer As HttpServerUtility = HttpContext.Current.Server

        Return oServer.MapPath(path)

    End Function
    ''' <summary>
    ''' String.Replace is case-sensitive, so only upper-case SIZE="n" attributes with exactly these
    ''' sizes are rewritten: SIZE="13" or size="12" stay as they are. &amp;apos; is also decoded to
    ''' a plain apostrophe.
    ''' </summary>
    Public Function FormatHTML(ByVal textIn As String) As String

        textIn = textIn.Replace("SIZE=""8""", "STYLE=""font-size:8pt""")
        textIn = textIn.Replace("SIZE=""9""", "STYLE=""font-size:9pt""")
        textIn = textIn.Replace("SIZE=""10""", "STYLE=""font-size:10pt""")
        textIn = textIn.Replace("SIZE=""11""", "STYLE=""font-size:11pt""")
        textIn = textIn.Replace("SIZE=""12""", "STYLE=""font-size:12pt""")
        textIn = textIn.Replace("SIZE=""14""", "STYLE=""font-size:14pt""")
        textIn = textIn.Replace("SIZE=""16""", "STYLE=""font-size:16pt""")
        textIn = textIn.Replace("SIZE=""18""", "STYLE=""font-size:18pt""")
        textIn = textIn.Replace("SIZE=""20""", "STYLE=""font-size:20pt""")
        textIn = textIn.Replace("SIZE=""22""", "STYLE=""font-size:22pt""")
        textIn = textIn.Replace("SIZE=""24""", "STYLE=""font-size:24pt""")
        textIn = textIn.Replace("SIZE=""26""", "STYLE=""font-size:26pt""")
        textIn = textIn.Replace("SIZE=""28""", "STYLE=""font-size:28pt""")
        textIn = textIn.Replace("SIZE=""36""", "STYLE=""font-size:36pt""")
        textIn = textIn.Replace("SIZE=""48""", "STYLE=""font-size:48pt""")
        textIn = textIn.Replace("SIZE=""72""", "STYLE=""font-size:72pt""")
        textIn = textIn.Replace("&apos;", "'")
        Return textIn

    End Function
    ''' <summary>
    ''' Empty entries are kept: a||b gives a, an empty string and b. A Nothing list throws at Split.
    ''' </summary>
    Public Function quickArrayList(ByVal list As String, Optional ByVal delimiter As Char = "|"c) As ArrayList

        Dim arr() As String
        Dim ret As New ArrayList

        arr = list.Split(delimiter)

        For Each s In arr
            ret.Add(s)
        Next

        quickArrayList = ret

    End Function

    ''' <summary>
    ''' Nothing arguments are skipped, duplicates and order are kept, and the result is typed as an
    ''' Object array whatever the element types of the inputs.
    ''' </summary>
    Public Function concatArrays(ByVal ParamArray arr() As Array) As Array

        Dim list As ArrayList
        Dim i As Array

        'DEV NOTE: This function works for the following scenarios:
        '1) arrays of multiple sizes
        '2) arrays with values twice provided
        '3) arrays with no initial values

        list = New ArrayList

        For Each i In arr
            'this loop is used for making sure that
            'we don't attempt to add a nothing collection to the List item
            If Not (i Is Nothing) Then
                list.AddRange(i)
            End If
        Next

        concatArrays = list.ToArray

    End Function

    ''' <summary>
    ''' DBNull gives an empty string; every other value goes through OverrideBlank, so Nothing also
    ''' gives an empty string and script blocks are stripped.
    ''' </summary>
    Public Function OverrideNull(ByVal oValue As Object) As String

        If IsDBNull(oValue) Then
            Return ""
        Else
            Return OverrideBlank(oValue)
        End If

    End Function

    ''' <summary>
    ''' DBNull returns oOverride directly; Nothing or empty text reach the same fallback through
    ''' OverrideBlank.
    ''' </summary>
    Public Function OverrideNull(ByVal oValue As Object, ByVal oOverride As String) As String
        If IsDBNull(oValue) Then
            Return oOverride
        Else
            Return OverrideBlank(oValue, oOverride)
        End If
    End Function

    ''' <summary>
    ''' DBNull returns the fallback unrounded; other values go to the Double OverrideBlank, which
    ''' rounds to RoundTo places (2 by default) and also falls back for non-numeric text.
    ''' </summary>
    Public Function OverrideNull(ByVal oValue As Object, ByVal oOverride As Double, Optional ByVal RoundTo As Int16 = 2) As Double
        'added round argument
        If IsDBNull(oValue) Then
            Return oOverride
        Else
            Return OverrideBlank(oValue, oOverride, , RoundTo)
        End If
    End Function

    ''' <summary>
    ''' DBNull returns the fallback; everything else is validated and converted by the Int64
    ''' OverrideBlank, which rounds fractions with CLng.
    ''' </summary>
    Public Function OverrideNull(ByVal oValue As Object, ByVal oOverride As Int64) As Int64
        If IsDBNull(oValue) Then
            Return oOverride
        Else
            Return OverrideBlank(oValue, oOverride)
        End If
    End Function
    ''' <summary>
    ''' DBNull gives oOverride, but invalid date text goes on to OverrideBlank and comes back as the
    ''' default Date rather than oOverride.
    ''' </summary>
    Public Function OverrideNull(ByVal oValue As Object, ByVal oOverride As Date) As Date
        If IsDBNull(oValue) Then
            Return oOverride
        Else
            Return OverrideBlank(oValue, oOverride)
        End If
    End Function

    ''' <summary>
    ''' Chosen when the fallback has no more specific overload, such as a Boolean passed by
    ''' BoolToDB.
    ''' </summary>
    Public Function OverrideNull(ByVal oValue As Object, ByVal oOverride As Object) As Object
        If IsDBNull(oValue) Then
            Return oOverride
        Else
            Return OverrideBlank(oValue, oOverride)
        End If
    End Function

    ''' <summary>
    ''' String core of the OverrideNull family: Nothing or empty text returns sOverride. When the
    ''' text contains script in any case, opening and closing script tags with any spacing or
    ''' attributes are first normalised. Everything from the first &lt;script&gt; to the last
    ''' &lt;/script&gt; on a line is then removed, so
    ''' a&lt;script&gt;1&lt;/script&gt;b&lt;script&gt;2&lt;/script&gt;c becomes ac. The pattern's
    ''' dot does not cross line breaks, so a block spanning lines stays in place.
    ''' </summary>
    Public Function OverrideBlank(ByVal sValue As Object, ByVal sOverride As String) As String

        If IsNothing(sValue) Then Return sOverride

        Dim ret As String = sValue.ToString
        If ret.Length = 0 Then Return sOverride

        If ret.ToLower.Contains("script") Then
            ret = System.Text.RegularExpressions.Regex.Replace(ret, "<( )*script([^>])*>", "<script>", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
            ret = System.Text.RegularExpressions.Regex.Replace(ret, "(<( )*(/)( )*script( )*>)", "</script>", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
            ret = System.Text.RegularExpressions.Regex.Replace(ret, "(<script>).*(</script>)", String.Empty, System.Text.RegularExpressions.RegexOptions.IgnoreCase)
        End If

        Return ret

    End Function

    ''' <summary>
    ''' Non-numeric text and the NaN and Infinity spellings return sOverride, as do values above
    ''' 999,999,999,999,999,999. Valid values are converted with CLng, which rounds halves to even:
    ''' 2.5 gives 2 and 3.5 gives 4.
    ''' </summary>
    Public Function OverrideBlank(ByVal sValue As Object, ByVal sOverride As Int64, Optional ByVal sErrMsg As String = "") As Int64

        If IsNothing(sValue) Then Return sOverride

        If sValue.ToString.Length = 0 Then Return sOverride

        If Not (IsNumeric(sValue)) Or UCase(CStr(sValue)) = "NAN" Or _
                                      UCase(CStr(sValue)) = "INFINITY" Or _
                                      UCase(CStr(sValue)) = "-INFINITY" Then
            If sErrMsg.Length > 0 Then
            End If
            Return sOverride
        ElseIf CDbl(sValue) > 999999999999999999 OrElse CDec(sValue) > 999999999999999999 Then ' 999,999,999,999,999,999
            If sErrMsg.Length > 0 Then
            End If
            Return sOverride
        Else
            Return CLng(sValue)
        End If

    End Function

    ''' <summary>
    ''' Same checks as the Int64 variant, but valid values are rounded by this class's Round to
    ''' RoundTo places: 3.14159 gives 3.14, and 2.675 with RoundTo 1 gives 2.7.
    ''' </summary>
    Public Function OverrideBlank(ByVal sValue As Object, ByVal sOverride As Double, Optional ByVal sErrMsg As String = "", Optional ByVal RoundTo As Int16 = 2) As Double

        If IsNothing(sValue) Then Return sOverride
        If sValue.ToString.Length = 0 Then Return sOverride

        If Not (IsNumeric(sValue)) Or UCase(CStr(sValue)) = "NAN" Or _
                                      UCase(CStr(sValue)) = "INFINITY" Or _
                                      UCase(CStr(sValue)) = "-INFINITY" Then
            If sErrMsg.Length > 0 Then
            End If
            Return sOverride
        ElseIf CDbl(sValue) > 999999999999999999 Then
            If sErrMsg.Length > 0 Then
            End If
            Return sOverride
        Else
            'rounds to RoundTo digits (two by default)
            Return Me.Round(CDbl(sValue), RoundTo)
        End If

    End Function

    ''' <summary>
    ''' Scales by 10 to the power roundTo, adds 0.5, floors and scales back, so halves round toward
    ''' positive infinity rather than to even: with roundTo 0, 2.5 gives 3 and -2.5 gives -2, while
    ''' -2.6 gives -3. Binary floating point can still shift a value that looks like an exact half.
    ''' </summary>
    Public Function Round(ByVal num As Double, ByVal roundTo As Short) As Double
        'replaces vbround() to resolve string matching issues during group object manipulations...

        Dim i As Double = num * 10 ^ roundTo
        i = Math.Sign(i) * Math.Abs(Math.Floor(i + 0.5))
        Return i / 10 ^ roundTo

    End Function

    ''' <summary>
    ''' Nothing or empty text gives sOverride, but non-empty text that IsDate rejects gives the
    ''' default Date value instead.
    ''' </summary>
    Public Function OverrideBlank(ByVal sValue As Object, ByVal sOverride As Date, Optional ByVal sErrMsg As String = "") As Date
        'replace argument errormsg with passed error message argument

        If IsNothing(sValue) Then Return sOverride

        If sValue.ToString.Length = 0 Then Return sOverride

        If Not (IsDate(sValue)) Then
            If sErrMsg.Length > 0 Then
            End If
            Return Nothing
        Else
            Return CDate(sValue)
        End If

    End Function

    ''' <summary>
    ''' Accepts only true or false, in any case, and converts with CBool. Other text, such as 1 or
    ''' yes, gives False rather than sOverride, while Nothing or empty text gives sOverride.
    ''' </summary>
    Public Function OverrideBlank(ByVal sValue As Object, ByVal sOverride As Boolean, Optional ByVal sErrMsg As String = "") As Boolean
        'replace argument errormsg with passed error message argument

        If IsNothing(sValue) Then Return sOverride

        If sValue.ToString.Length = 0 Then Return sOverride

        If UCase(sValue.ToString) = "TRUE" Or _
           UCase(sValue.ToString) = "FALSE" Then
            Return CBool(sValue)
        Else
            If sErrMsg.Length > 0 Then
            End If
            Return False
        End If

    End Function


    ''' <summary>
    ''' Shorthand for the string variant with an empty fallback; Replace and DBSafe use it, so their
    ''' output is script-stripped as well.
    ''' </summary>
    Public Function OverrideBlank(ByVal sValue As Object) As String

        Return OverrideBlank(sValue, "")

    End Function

    ''' <summary>
    ''' NodeName is an XPath relative to Node; when it matches nothing, a child element with that
    ''' name is created, so it must be a plain element name for a later call to find the node again.
    ''' With CDATA, RemoveAll clears the existing element's children and attributes before the CDATA
    ''' section is added; otherwise InnerText replaces the content and escapes any markup.
    ''' </summary>
    Public Function XMLSetNodeValue(ByVal Doc As XmlDocument, ByVal Node As XmlNode, ByVal NodeName As String, ByVal Value As String, Optional ByVal CDATA As Boolean = False) As XmlElement

        Dim oNode As XmlNode = Node.SelectSingleNode(NodeName)

        If IsNothing(oNode) Then
            oNode = XMLAppendChild(Doc, Node, NodeName, Value, CDATA)
        Else
            If CDATA Then
                Dim oCdata As XmlCDataSection = Doc.CreateCDataSection(Value)
                oNode.RemoveAll()
                oNode.AppendChild(oCdata)
            Else
                oNode.InnerText = Value
            End If
        End If

        Return oNode

    End Function

    ''' <summary>
    ''' Sets raw XML content: when NodeName matches nothing, a new child is created through
    ''' XMLAppendChildXML; otherwise InnerXml replaces the existing content. Value must be a
    ''' well-formed fragment, or XmlException is thrown.
    ''' </summary>
    Public Function XMLSetNodeXML(ByVal Doc As XmlDocument, ByVal Node As XmlNode, ByVal NodeName As String, ByVal Value As String) As XmlElement

        Dim oNode As XmlNode = Node.SelectSingleNode(NodeName)

        If IsNothing(oNode) Then
            oNode = XMLAppendChildXML(Doc, Node, NodeName, Value)
        Else
            oNode.InnerXml = Value
        End If

        Return oNode

    End Function

    ''' <summary>
    ''' Creates the attribute in Doc and lets SetNamedItem replace any attribute of the same name,
    ''' so repeated calls overwrite rather than duplicate. Node must be an element, since other node
    ''' kinds have no Attributes collection.
    ''' </summary>
    Public Sub XMLSetAttrValue(ByVal Doc As XmlDocument, ByVal Node As XmlNode, ByVal Attribute As String, ByVal Value As String)

        Dim oAttr As XmlAttribute = Doc.CreateAttribute(Attribute)

        oAttr.Value = Value
        Node.Attributes.SetNamedItem(oAttr)

    End Sub

    ''' <summary>
    ''' Always appends a new element even when one with the same name exists; XMLSetNodeValue is the
    ''' update-in-place path. Text goes in escaped through InnerText, or unescaped inside a CDATA
    ''' section.
    ''' </summary>
    Function XMLAppendChild(ByVal doc As XmlDocument, ByVal Node As XmlNode, ByVal ChildName As String, Optional ByVal Value As String = "", Optional ByVal CDATA As Boolean = False) As XmlElement

        Dim oNewNode As XmlElement = doc.CreateElement(ChildName)

        If CDATA Then
            Dim oCDATA As XmlCDataSection = doc.CreateCDataSection(Value)
            oNewNode.AppendChild(oCDATA)
        Else
            oNewNode.InnerText = Value
        End If

        Node.AppendChild(oNewNode)

        Return oNewNode

    End Function

    ''' <summary>
    ''' Same as the plain overload, but the element is created in NamespaceURI with the given
    ''' Prefix.
    ''' </summary>
    Function XMLAppendChild(ByVal doc As XmlDocument, ByVal Node As XmlNode, ByVal ChildName As String, ByVal Prefix As String, ByVal NamespaceURI As String, Optional ByVal Value As String = "", Optional ByVal CDATA As Boolean = False) As XmlElement

        Dim oNewNode As XmlElement = doc.CreateElement(Prefix, ChildName, NamespaceURI)

        If CDATA Then
            Dim oCDATA As XmlCDataSection = doc.CreateCDataSection(Value)
            oNewNode.AppendChild(oCDATA)
        Else
            oNewNode.InnerText = Value
        End If

        Node.AppendChild(oNewNode)

        Return oNewNode

    End Function

    ''' <summary>
    ''' With ForceNew, a new element is appended whose content is Value parsed as XML. Without it,
    ''' the first existing match of ChildName receives Value's nodes as extra children, keeping what
    ''' it already has, and a missing one is created as with ForceNew. An empty ChildName appends
    ''' Value's nodes straight to Node. Value must be well-formed XML on every path.
    ''' </summary>
    Function XMLAppendChildXML(ByVal doc As XmlDocument, ByVal Node As XmlNode, ByVal ChildName As String, ByVal Value As String, Optional ByVal ForceNew As Boolean = True) As XmlElement
        'modified to check for ForceNew true or false only create new node if node exists UNLESS forcenew is true

        Dim oNewNode As XmlElement
        Dim oDocumentFragment As XmlDocumentFragment
        Dim oExisting As XmlNode

        If ChildName.Length > 0 Then

            If ForceNew Then
                oNewNode = doc.CreateElement(ChildName)
                oNewNode.InnerXml = Value
                Node.AppendChild(oNewNode)
                Return oNewNode
            Else

                oExisting = Node.SelectSingleNode(ChildName)

                If IsNothing(oExisting) Then
                    oNewNode = doc.CreateElement(ChildName)
                    oNewNode.InnerXml = Value
                    Node.AppendChild(oNewNode)
                    Return oNewNode

                Else

                    ' A document fragment lets Value hold several top-level nodes; appending the
                    ' fragment moves all of them under the target, in order.
                    oDocumentFragment = doc.CreateDocumentFragment
                    oDocumentFragment.InnerXml = Value


                    Return oExisting.AppendChild(oDocumentFragment)

                End If

            End If
        Else

            oDocumentFragment = doc.CreateDocumentFragment
            oDocumentFragment.InnerXml = Value
            Return Node.AppendChild(oDocumentFragment)

        End If

    End Function

    ''' <summary>
    ''' InnerText joins the text of all descendants; a missing element or child gives an empty
    ''' string.
    ''' </summary>
    Public Function XMLGetNodeValue(ByVal xNode As XmlElement, ByVal sNodeName As String) As String

        If xNode Is Nothing Then Return ""

        'gets the inner text of the sNodeName node in xNode
        If Not (xNode.SelectSingleNode(sNodeName) Is Nothing) Then
            Dim xnInnerNode As XmlNode = xNode.SelectSingleNode(sNodeName)
            If xnInnerNode Is Nothing Then Return "" Else Return xnInnerNode.InnerText
        Else
            Return ""
        End If

    End Function

    ''' <summary>
    ''' A missing attribute gives an empty string; xElement must not be Nothing.
    ''' </summary>
    Public Function XMLGetAttrValue(ByVal xElement As XmlElement, ByVal AttributeValue As String) As String

        Dim oAttr As XmlNode = xElement.Attributes.GetNamedItem(AttributeValue)

        If oAttr Is Nothing Then Return ""

        Return oAttr.Value

    End Function

#Region "Delimited Lists"

    ''' <summary>
    ''' Builds a set of the distinct entries, each stored as both key and value. Later duplicates
    ''' are ignored and matching is case-sensitive, so a,b,a,A yields three entries, and the
    ''' Hashtable keeps no order. An empty List gives a single empty-string entry.
    ''' </summary>
    Public Function DelimitedListToHashTable(ByVal List As String, Optional ByVal Delimiter As String = ",") As Hashtable

        Dim oElements As String() = List.Split(Delimiter)
        Dim oList As New Hashtable
        Dim i As Int32

        For i = 0 To oElements.Length - 1
            If oList.ContainsKey(oElements(i)) = False Then
                oList.Add(oElements(i), oElements(i))
            End If
        Next

        Return oList

    End Function

#End Region

#Region "SQL Safety"

    'this function removes the possibility of an SQL injection attack on the parameters
    Public Function DBSafe(ByVal sParam As String) As String
        ' Nothing becomes an empty string here and script blocks are stripped before scrubbing;
        ' the length check also keeps Nothing from reaching scrubFreeSQLParameter, whose ToString
        ' calls need a value.
        sParam = OverrideBlank(sParam)
        If sParam.Length > 0 Then
            sParam = scrubFreeSQLParameter(sParam)
        End If
        Return sParam

    End Function

#End Region

#Region "Scrub Free SQL Parameter"

    ''' <summary>
    ''' Processes the text in fixed steps whose order matters. The suspect flag is set from the raw
    ''' input, escaped quotes are removed before the remaining quotes are doubled, and # becomes a
    ''' doubled quote only after that doubling, so it is not doubled again. Trace: a\'b#c becomes
    ''' ab''c, and 50% becomes 50[%]. DBNull is returned untouched.
    ''' </summary>
    Public Function scrubFreeSQLParameter(ByVal strValue As Object) As String

        Dim bIsSuspect As Boolean = False

        If Not (IsDBNull(strValue)) Then
            'Keywords should be added to the following line as needed to prevent SQL Injections...
            If strValue.ToString().Contains("'") _
               Or strValue.ToString().Contains("--") _
               Or strValue.ToString().Contains(";") _
               Or strValue.ToString().Contains("#") Then
                'Whatever the keywords might be
                'at this point the script has a strong indication that this is a suspect vulnerability attack...
                bIsSuspect = True
            End If
            '1.0----------------------------------------------------------------------------------------------
            'since the ' is not the only way to wreak havoc on databases with SQL we also have to 
            'remove the backslash escaped forms \'' and \' of the single quote entirely...
            strValue = Replace(strValue, "\''", "")
            'This has the potential for getting a double escape character which would break the database -
            'therefore the escaped apostrophe is removed as well...
            strValue = Replace(strValue, "\'", "")
            'After we know that we don't have a problem nullifying one of the values in the string we can escape
            'the remaining single quote which might indicate a problem or be part of the string's value...
            strValue = Replace(strValue, "'", "''")
            '2.0----------------------------------------------------------------------------------------------
            'These are other potential ways of getting access to the database that might not be as easily spotted...
            strValue = Replace(strValue, "%", "[%]")
            strValue = Replace(strValue, "--", "")                                     'comments/rem
            strValue = Replace(strValue, ";", "")                                      '; is not needed in SQL statement unless it is the end of the statement
            strValue = Replace(strValue, "#", "''")                                    'stored as an escaped single quote
            '3.0----------------------------------------------------------------------------------------------
            ' If the string contained any of the above keywords that indicate a possible suspect
            ' then we are going to give something away that might cause us a problem in the future later
            ' here we are going to put spaces in between the letters and th e word to prevent parsing it out later
            If bIsSuspect = True Then
                ' This runs only when the input held a quote, "--", ";" or "#". Each keyword
                ' matches only when followed by a space, and the stored text then carries literal
                ' "&nbsp;" around it. For example, "drop table;" becomes "&nbsp;drop&nbsp;table".
                strValue = System.Text.RegularExpressions.Regex.Replace(strValue, "xp_ ", "&nbsp;xp_&nbsp;", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
                strValue = System.Text.RegularExpressions.Regex.Replace(strValue, "update ", "&nbsp;update&nbsp;", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
                strValue = System.Text.RegularExpressions.Regex.Replace(strValue, "insert ", "&nbsp;insert&nbsp;", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
                strValue = System.Text.RegularExpressions.Regex.Replace(strValue, "drop ", "&nbsp;drop&nbsp;", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
                strValue = System.Text.RegularExpressions.Regex.Replace(strValue, "alter ", "&nbsp;alter&nbsp;", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
                strValue = System.Text.RegularExpressions.Regex.Replace(strValue, "create ", "&nbsp;create&nbsp;", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
                strValue = System.Text.RegularExpressions.Regex.Replace(strValue, "rename ", "&nbsp;rename&nbsp;", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
                strValue = System.Text.RegularExpressions.Regex.Replace(strValue, "delete ", "&nbsp;delete&nbsp;", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
                strValue = System.Text.RegularExpressions.Regex.Replace(strValue, "replace ", "&nbsp;replace&nbsp;", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
                strValue = System.Text.RegularExpressions.Regex.Replace(strValue, "declare ", "&nbsp;declare&nbsp;", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
            End If
            '4.0----------------------------------------------------------------------------------------------
            Return strValue
            '---------------------------------------------------------------------------------------------------
        Else
            'spacing is here to indicate the lack of processing for a null parameter...
            Return strValue
        End If

    End Function

#End Region


    ''' <summary>
    ''' Converts HTML to plain text in ordered passes. Line breaks become spaces first so that the
    ''' dot in the head, script and style patterns can span what were separate lines, and runs of
    ''' spaces collapse. Head, script and style blocks are then removed whole, layout tags become
    ''' tabs or line breaks, every other tag is dropped, and finally a few entities are decoded.
    ''' </summary>
    Function StripHTML(ByVal source As String, Optional ByVal trimResult As Boolean = False) As String

        Dim result As String

        Try
            result = source.Replace(vbCr, " ")
            result = result.Replace(vbLf, " ")
            result = result.Replace(vbTab, String.Empty)

            result = System.Text.RegularExpressions.Regex.Replace(result, "( )+", " ")
            result = System.Text.RegularExpressions.Regex.Replace(result, "<( )*head([^>])*>", "<head>", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
            result = System.Text.RegularExpressions.Regex.Replace(result, "(<( )*(/)( )*head( )*>)", "</head>", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
            result = System.Text.RegularExpressions.Regex.Replace(result, "(<head>).*(</head>)", String.Empty, System.Text.RegularExpressions.RegexOptions.IgnoreCase)
            result = System.Text.RegularExpressions.Regex.Replace(result, "<( )*script([^>])*>", "<script>", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
            result = System.Text.RegularExpressions.Regex.Replace(result, "(<( )*(/)( )*script( )*>)", "</script>", System.Text.RegularExpressions.RegexOptions.IgnoreCase)

            result = System.Text.RegularExpressions.Regex.Replace(result, "(<script>).*(</script>)", String.Empty, System.Text.RegularExpressions.RegexOptions.IgnoreCase)

            result = System.Text.RegularExpressions.Regex.Replace(result, "<( )*style([^>])*>", "<style>", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
            result = System.Text.RegularExpressions.Regex.Replace(result, "(<( )*(/)( )*style( )*>)", "</style>", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
            result = System.Text.RegularExpressions.Regex.Replace(result, "(<style>).*(</style>)", String.Empty, System.Text.RegularExpressions.RegexOptions.IgnoreCase)
            ' These replacements insert the only tabs and line breaks in the output, since all
            ' original ones were removed above: <p>a</p><p>b</p> gives two CRLFs before a and two
            ' before b.
            result = System.Text.RegularExpressions.Regex.Replace(result, "<( )*td([^>])*>", vbTab, System.Text.RegularExpressions.RegexOptions.IgnoreCase)
            result = System.Text.RegularExpressions.Regex.Replace(result, "<( )*br( )*>", vbCrLf, System.Text.RegularExpressions.RegexOptions.IgnoreCase)
            result = System.Text.RegularExpressions.Regex.Replace(result, "<( )*li( )*>", vbCrLf, System.Text.RegularExpressions.RegexOptions.IgnoreCase)
            result = System.Text.RegularExpressions.Regex.Replace(result, "<( )*div([^>])*>", vbCrLf & vbCrLf, System.Text.RegularExpressions.RegexOptions.IgnoreCase)
            result = System.Text.RegularExpressions.Regex.Replace(result, "<( )*tr([^>])*>", vbCrLf & vbCrLf, System.Text.RegularExpressions.RegexOptions.IgnoreCase)
            result = System.Text.RegularExpressions.Regex.Replace(result, "<( )*p([^>])*>", vbCrLf & vbCrLf, System.Text.RegularExpressions.RegexOptions.IgnoreCase)
            ' Any tag not converted above, closing tags included, is removed here.
            result = System.Text.RegularExpressions.Regex.Replace(result, "<[^>]*>", String.Empty, System.Text.RegularExpressions.RegexOptions.IgnoreCase)

            result = System.Text.RegularExpressions.Regex.Replace(result, " ", " ", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
            result = System.Text.RegularExpressions.Regex.Replace(result, "&bull;", " * ", System.Text.RegularExpressions.RegexOptions.IgnoreCase)

            ' &lt; and &gt; are decoded only after every tag has been removed, so the decoded
            ' angle brackets stay as text.
            result = System.Text.RegularExpressions.Regex.Replace(result, "&lsaquo;", "<", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
            result = System.Text.RegularExpressions.Regex.Replace(result, "&rsaquo;", ">", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
            result = System.Text.RegularExpressions.Regex.Replace(result, "&trade;", "(tm)", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
            result = System.Text.RegularExpressions.Regex.Replace(result, "&frasl;", "/", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
            result = System.Text.RegularExpressions.Regex.Replace(result, "&lt;", "<", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
            result = System.Text.RegularExpressions.Regex.Replace(result, "&gt;", ">", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
            result = System.Text.RegularExpressions.Regex.Replace(result, "&copy;", "(c)", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
            result = System.Text.RegularExpressions.Regex.Replace(result, "&reg;", "(r)", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
            ' Any other entity of 2 to 6 characters, "&amp;" included, is removed rather than
            ' decoded: "A &amp; B" becomes "A  B".
            result = System.Text.RegularExpressions.Regex.Replace(result, "&(.{2,6});", String.Empty, System.Text.RegularExpressions.RegexOptions.IgnoreCase)

            ' Trimming removes the leading line breaks that an opening <p> or <div> leaves behind.
            If trimResult Then result = result.Trim

            Return result

        Catch ex As SystemException
            ' Failures such as a Nothing source return the exception message as the result, so the
            ' caller receives text either way.
            result = ex.Message
            StripHTML = result
        End Try

    End Function

    Public Function MS_HTTPPost(ByVal server As String, ByVal body As String, _
                                Optional ByVal page As String = "/services/utilities.aspx", _
                                Optional ByVal Port As Int16 = 80, _
                                Optional ByVal UseSSL As Boolean = False) As String

        Dim sProtocol As String
        Dim sPort As String = ""

        If UseSSL Then
            sProtocol = "https://"
        Else
            sProtocol = "http://"
        End If

        If Port <> 80 Then
            sPort = ":" + Port.ToString
        End If


        'update logic to add port info.
        Return httpPostXML(sProtocol + server + sPort + page, body, 180000, "POST", "application/x-www-form-urlencoded|application/xml")

    End Function

    ''' <summary>
    ''' Sends postData as UTF-8 and returns the response body decoded as UTF-8. Any failure,
    ''' including a timeout (in milliseconds, 180000 by default) or an error status, returns an
    ''' empty string, the same result as an empty response. contentType is sent exactly as given.
    ''' </summary>
    Public Function httpPostXML(ByVal endPoint As String, Optional ByVal postData As String = "", Optional ByVal timeout As Long = 180000, Optional ByVal postType As String = "POST", Optional ByVal contentType As String = "application/x-www-form-urlencoded|application/xml") As String
        Dim nvc As New Specialized.NameValueCollection
        Dim ascii As New System.Text.UTF8Encoding
        Dim req As System.Net.HttpWebRequest
        Dim byteData() As Byte
        Dim stream As IO.Stream
        Dim reader As IO.StreamReader
        Dim data As String

        Try
            ' Assigning the callback changes certificate checking for every HttpWebRequest in the
            ' process, not just this one, and it stays in place after the call returns.
            System.Net.ServicePointManager.ServerCertificateValidationCallback = AddressOf certPolicy.CheckValidationResult
            req = CType(System.Net.WebRequest.Create(endPoint), System.Net.HttpWebRequest)

            byteData = ascii.GetBytes(postData)
            req.ContentType = contentType
            ' ContentLength must be the byte count rather than the character count, since UTF-8
            ' can use several bytes for one character.
            req.ContentLength = byteData.Length
            req.Method = postType
            req.Timeout = timeout
            ' A method without a body, such as GET, makes GetRequestStream throw, which lands in
            ' the Catch and returns an empty string.
            stream = req.GetRequestStream()

            stream.Write(byteData, 0, byteData.Length)
            stream.Close()

            stream = req.GetResponse.GetResponseStream()
            reader = New IO.StreamReader(stream, System.Text.Encoding.UTF8)
            data = reader.ReadToEnd
            stream.Close()
            reader.Close()
            req = Nothing
            stream = Nothing
            reader = Nothing

            Return data.ToString

        Catch ex As Exception

            Return ""

        End Try

    End Function

    ''' <summary>
    ''' Certificate callback for httpPostXML: a server certificate is accepted only when the
    ''' platform reported no SSL policy errors, so a name mismatch, an untrusted chain or a missing
    ''' certificate each fail the request.
    ''' </summary>
    Class CertAllPolicy

        Function CheckValidationResult(ByVal sender As Object, _
                                       ByVal certificate As System.Security.Cryptography.X509Certificates.X509Certificate, _
                                       ByVal chain As System.Security.Cryptography.X509Certificates.X509Chain, _
                                       ByVal sslPolicyErrors As System.Net.Security.SslPolicyErrors) As Boolean
            Return sslPolicyErrors = System.Net.Security.SslPolicyErrors.None
        End Function

    End Class

End Class
