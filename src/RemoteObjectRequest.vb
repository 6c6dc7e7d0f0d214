Imports com.TheSilentGroup.Fluorine

''' <summary>
''' Turns database rows into the ASObject rows the web service returns, keyed by column name.
''' </summary>
Public Class RemoteObjectRequest

    Public Function getArrayFromDataTable(dt As DataTable) As Array
        Dim al As New ArrayList
        For Each dr As DataRow In dt.Rows
            al.Add(buildASObjectFromDataRow(dr))
        Next
        Return al.ToArray
    End Function

    ''' <summary>
    ''' Nothing for no row.
    ''' </summary>
    Public Function buildASObjectFromDataRow(dr As DataRow) As ASObject
        If dr Is Nothing Then Return Nothing
        Dim o As New ASObject
        For Each dc As DataColumn In dr.Table.Columns
            o(dc.ColumnName) = dr(dc)
        Next
        Return o
    End Function

End Class
