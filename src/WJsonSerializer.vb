' Converts JSON text into Fluorine ASObject instances and arrays by walking Newtonsoft
' JsonTextReader tokens, and writes ASObjects, DataTables and DataRows back out as JSON.
' DeserializeObject reads the first token and hands the reader to dObj or dArr. These call each
' other for nested values, and each returns once it has consumed its own closing token, which
' leaves the shared reader at the next sibling. The writer methods honour formatOutput for
' indentation, and Option Compare Text makes the Select Case matches on type names
' case-insensitive.
Option Compare Text
Imports com.TheSilentGroup.Fluorine
Imports System.Data
Imports Newtonsoft
Imports Newtonsoft.Json
Public Class WJsonSerializer
    Public formatOutput As Boolean = False
    ''' <summary>
    ''' Makes a flat walk without recursion, suited to an array of flat objects: [{"a":1},{"a":2}]
    ''' gives two ASObjects, while a lone top-level object is never added because insideArray stays
    ''' False.
    ''' </summary>
    Function DeserializeArray(ByVal value As String) As Array

        Dim sr As System.IO.StringReader
        sr = New System.IO.StringReader(value)

        Dim reader As JsonReader
        reader = New JsonTextReader(sr)

        Dim al As New ArrayList()
        Dim insideArray As Boolean = False
        Dim o As ASObject
        Dim fld As String = ""

        Do While (reader.Read)

            Select Case reader.TokenType

                Case JsonToken.StartArray
                    insideArray = True

                Case JsonToken.StartObject
                    o = New ASObject()

                Case JsonToken.PropertyName
                    fld = reader.Value

                Case JsonToken.EndObject
                    If insideArray Then
                        al.Add(o)
                    End If

                Case JsonToken.EndArray

                ' A scalar is stored only while a property name is pending, and the name is then
                ' cleared, so bare array elements such as [1,2] are ignored.
                Case JsonToken.Date, JsonToken.Integer, JsonToken.Boolean, JsonToken.String, JsonToken.Null, JsonToken.Float
                    If fld.Length > 0 Then
                        o(fld) = reader.Value
                        fld = ""
                    End If

            End Select

        Loop

        Return al.ToArray

    End Function
    ''' <summary>
    ''' Nothing gives an empty ASObject, a top-level object gives its fields, a top-level array is
    ''' wrapped under the key "array", and a scalar or empty text gives Nothing.
    ''' </summary>
    Public Function DeserializeObject(ByVal value As String) As ASObject

        If IsNothing(value) Then
            Return New ASObject
        End If

        Dim sr As System.IO.StringReader
        sr = New System.IO.StringReader(value)

        Dim reader As JsonReader
        reader = New JsonTextReader(sr)

        reader.Read()

        If reader.TokenType = JsonToken.StartObject Then

            Return dObj(reader)

        ElseIf reader.TokenType = JsonToken.StartArray Then

            Dim obj As New ASObject
            obj("array") = dArr(reader)

            Return obj

        End If

        Return Nothing

    End Function
    ''' <summary>
    ''' Expects the reader to sit just past a StartObject. It stops at the first EndObject it reads,
    ''' because nested objects are consumed by the recursive calls, and it returns what it has if
    ''' the input ends early.
    ''' </summary>
    Private Function dObj(ByVal reader As JsonReader) As ASObject

        Dim o As New ASObject
        Dim fld As String = ""

        While reader.Read()

            Select Case reader.TokenType

                Case JsonToken.StartArray
                    If fld.Length > 0 Then
                        o(fld) = dArr(reader)
                        fld = ""
                    End If

                Case JsonToken.StartObject
                    If fld.Length > 0 Then
                        o(fld) = dObj(reader)
                        fld = ""
                    End If

                Case JsonToken.EndObject
                    Return o

                Case JsonToken.PropertyName
                    fld = reader.Value

                ' A JSON null stores reader.Value, which is Nothing for a null token, so the key
                ' is kept without a value.
                Case JsonToken.Date, JsonToken.Integer, JsonToken.Boolean, JsonToken.String, JsonToken.Null, JsonToken.Float
                    If fld.Length > 0 Then
                        o(fld) = reader.Value
                        fld = ""
                    End If

            End Select

        End While

        Return o

    End Function
    ''' <summary>
    ''' Expects the reader to sit just past a StartArray and returns at the matching EndArray.
    ''' Elements keep their order, nested objects and arrays recurse, and null entries are dropped,
    ''' so [1,null,2] gives two elements.
    ''' </summary>
    Private Function dArr(ByVal reader As JsonReader) As Array

        Dim al As New ArrayList()

        While reader.Read()

            Select Case reader.TokenType

                Case JsonToken.StartObject
                    al.Add(dObj(reader))

                Case JsonToken.StartArray
                    al.Add(dArr(reader))

                Case JsonToken.String
                    al.Add(reader.Value())

                Case JsonToken.Boolean
                    al.Add(reader.Value())

                Case JsonToken.Integer
                    al.Add(reader.Value())

                Case JsonToken.Float
                    al.Add(reader.Value())

                Case JsonToken.EndArray
                    Return al.ToArray

                Case JsonToken.Null

                Case JsonToken.Undefined

                Case JsonToken.EndObject

            End Select

        End While

        Return al.ToArray

    End Function
    Function SerializeASObject(ByVal val As ASObject) As String

        ' IsoDateTimeConverter makes Date values serialize as ISO 8601 strings.
        Dim isoDateTimeConverter As Converters.IsoDateTimeConverter
        isoDateTimeConverter = New Converters.IsoDateTimeConverter

        Return JsonConvert.SerializeObject(val, New JsonConverter() {isoDateTimeConverter})

    End Function
    ''' <summary>
    ''' Writes one JSON object per row inside an array. DBNull columns are left out of the object
    ''' rather than written as null, so rows can carry different key sets.
    ''' </summary>
    Function SerializeDataTable(ByVal val As DataTable) As String

        Dim s As StringWriterWithEncoding = New StringWriterWithEncoding(New System.Text.StringBuilder, System.Text.Encoding.UTF8)
        Dim writer As JsonTextWriter = New JsonTextWriter(s)

        If formatOutput Then
            writer.Formatting = Formatting.Indented
        Else
            writer.Formatting = Formatting.None
        End If

        writer.WriteStartArray()

        For Each dr As DataRow In val.Rows
            writer.WriteStartObject()
            For Each dc As DataColumn In val.Columns
                If Not IsDBNull(dr(dc.ColumnName)) Then
                    writer.WritePropertyName(dc.ColumnName)
                    ' Guids become strings. A DateTime with any hour, minute or second, such as
                    ' 14:30:00 (sum 44), keeps its time without fractional seconds, while one
                    ' whose sum is zero is written as a date only, even if it has milliseconds.
                    Select Case dr(dc.ColumnName).GetType.FullName
                        Case "System.Guid"
                            writer.WriteValue(dr(dc.ColumnName).ToString)
                        Case "System.DateTime"
                            Dim dt As Date = dr(dc.ColumnName)
                            If (dt.Hour + dt.Minute + dt.Second) > 0 Then
                                ' The separators are quoted so they are written literally,
                                ' whatever the current culture's separators are.
                                writer.WriteValue(dt.ToString("yyyy'-'MM'-'dd'T'HH':'mm':'ss"))
                            Else
                                writer.WriteValue(dt.ToString("yyyy'-'MM'-'dd"))
                            End If

                        Case Else
                            writer.WriteValue(dr(dc.ColumnName))
                    End Select
                End If
            Next
            writer.WriteEndObject()
        Next

        writer.WriteEndArray()
        writer.Flush()

        Dim json As String = s.GetStringBuilder().ToString()

        Return json

    End Function
    ''' <summary>
    ''' Applies the same column rules as SerializeDataTable to a single row, written as one object
    ''' without an enclosing array.
    ''' </summary>
    Function SerializeDataRow(ByVal row As DataRow) As String

        Dim s As StringWriterWithEncoding = New StringWriterWithEncoding(New System.Text.StringBuilder, System.Text.Encoding.UTF8)
        Dim writer As JsonTextWriter = New JsonTextWriter(s)

        If formatOutput Then
            writer.Formatting = Formatting.Indented
        Else
            writer.Formatting = Formatting.None
        End If

        writer.WriteStartObject()

        For Each dc As DataColumn In row.Table.Columns
            If Not IsDBNull(row(dc.ColumnName)) Then
                writer.WritePropertyName(dc.ColumnName)
                Select Case row(dc.ColumnName).GetType.FullName
                    Case "System.Guid"
                        writer.WriteValue(row(dc.ColumnName).ToString)
                    Case "System.DateTime"
                        Dim dt As Date = row(dc.ColumnName)
                        If (dt.Hour + dt.Minute + dt.Second) > 0 Then
                            writer.WriteValue(dt.ToString("yyyy'-'MM'-'dd'T'HH':'mm':'ss"))
                        Else
                            writer.WriteValue(dt.ToString("yyyy'-'MM'-'dd"))
                        End If

                    Case Else
                        writer.WriteValue(row(dc.ColumnName))
                End Select
            End If
        Next

        writer.WriteEndObject()
        writer.Flush()

        Dim json As String = s.GetStringBuilder().ToString()

        Return json

    End Function
    ''' <summary>
    ''' Each element must be an ASObject. Its SerializeASObject text is inserted raw, and raw writes
    ''' get no automatic separators, hence the manual comma: two elements give [{...},{...}].
    ''' </summary>
    Function SerializeArray(ByVal val As Array) As String

        Dim s As StringWriterWithEncoding = New StringWriterWithEncoding(New System.Text.StringBuilder, System.Text.Encoding.UTF8)
        Dim writer As JsonTextWriter = New JsonTextWriter(s)

        Dim obj As ASObject
        Dim isFirst As Boolean = True

        If formatOutput Then
            writer.Formatting = Formatting.Indented
        Else
            writer.Formatting = Formatting.None
        End If

        writer.WriteStartArray()

        For i As Long = 0 To val.Length - 1
            If Not isFirst Then
                writer.WriteRaw(",")
            Else
                isFirst = False
            End If
            obj = val(i)
            writer.WriteRaw(SerializeASObject(obj))
        Next

        writer.WriteEndArray()
        writer.Flush()

        Dim json As String = s.GetStringBuilder().ToString()

        Return json
    End Function
    ''' <summary>
    ''' Builds a name-value fragment such as Price=1234.5. Guids and dates are single-quoted, with
    ''' the same midnight rule as above. Numerics use the invariant culture, so the decimal point
    ''' stays a dot. Other values are single-quoted after u.JSSafe, and DBNull gives Price=null.
    ''' </summary>
    Function SerializeField(ByVal row As DataRow, ByVal fld As String, Optional ByVal separator As String = "=") As String

        Dim col As DataColumn = row.Table.Columns(fld)
        Dim o As String = ""
        Dim u As New Utilities

        o = col.ColumnName & separator

        If Not IsDBNull(row(col.ColumnName)) Then

            Select Case row(col.ColumnName).GetType.FullName
                Case "System.Guid"

                    o &= "'" & row(col.ColumnName).ToString & "'"

                Case "System.DateTime"

                    Dim dt As Date = row(col.ColumnName)
                    If (dt.Hour + dt.Minute + dt.Second) > 0 Then
                        o &= "'" & dt.ToString("yyyy'-'MM'-'dd'T'HH':'mm':'ss") & "'"
                    Else
                        o &= "'" & dt.ToString("yyyy'-'MM'-'dd") & "'"
                    End If

                Case Else
                    ' IsNumeric also accepts numeric-looking strings, so a text column holding
                    ' "42" is written unquoted.
                    If IsNumeric(row(col.ColumnName)) Then
                        o &= Convert.ToString(row(col.ColumnName), Globalization.CultureInfo.InvariantCulture)
                    Else
                        o &= "'" & u.JSSafe(row(col.ColumnName), False) & "'"
                    End If

            End Select

        Else
            o &= "null"
        End If

        Return o

    End Function
    ''' <summary>
    ''' Maps each column's Type.Name to "number" for Decimal, "int" for Int32 and Int64, and "date"
    ''' for DateTime; columns of other types, such as String, Double or Boolean, get no entry.
    ''' </summary>
    Function SerializeColumns(dt As DataTable) As ASObject

        Dim dc As DataColumn
        Dim obj As New ASObject

        For Each dc In dt.Columns

            Select Case dc.DataType.Name
                Case "Decimal", "Money"
                    obj(dc.ColumnName) = "number"

                Case "Int32", "Int64", "Long", "Int"
                    obj(dc.ColumnName) = "int"

                Case "DateTime", "Date"
                    obj(dc.ColumnName) = "date"
            End Select

        Next

        Return obj

    End Function

End Class
