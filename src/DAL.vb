Imports System.Data.SqlClient

''' <summary>
''' SQL Server access for database mode. The parameters added since the last RemoveParameters go
''' on every command that runs, and each command opens and closes its own connection.
''' </summary>
Public Class DAL

    Private connectionString As String
    Private parameters As New List(Of SqlParameter)
    Private _returnValue As Object

    ''' <summary>
    ''' The return value of the last stored procedure run by ExecNonQuery(procedure).
    ''' </summary>
    Public ReadOnly Property ReturnValue As Object
        Get
            Return _returnValue
        End Get
    End Property

    Public Sub New(connectionString As String)
        Me.connectionString = connectionString
    End Sub

    Public Sub AddParameter(name As String, value As Object)
        parameters.Add(New SqlParameter(name, If(value, DBNull.Value)))
    End Sub

    Public Sub RemoveParameters()
        parameters.Clear()
    End Sub

    Public Function ExecuteDataTable(commandType As CommandType, sql As String) As DataTable
        Return fill(commandType, sql).Tables(0)
    End Function

    Public Function ExecuteDataset(procedure As String) As DataSet
        Return fill(CommandType.StoredProcedure, procedure)
    End Function

    ''' <summary>
    ''' The first row of the procedure's first result, or Nothing.
    ''' </summary>
    Public Function ExecuteDataRow(procedure As String) As DataRow
        Dim ds As DataSet = ExecuteDataset(procedure)
        If ds.Tables.Count = 0 OrElse ds.Tables(0).Rows.Count = 0 Then Return Nothing
        Return ds.Tables(0).Rows(0)
    End Function

    Public Sub ExecNonQuery(procedure As String)
        Dim result As New SqlParameter("@RETURN_VALUE", SqlDbType.Int)
        result.Direction = ParameterDirection.ReturnValue
        execute(CommandType.StoredProcedure, procedure, Function(cmd)
                                                             cmd.Parameters.Add(result)
                                                             Return cmd.ExecuteNonQuery()
                                                         End Function)
        _returnValue = result.Value
    End Sub

    Public Sub ExecNonQuery(commandType As CommandType, sql As String)
        execute(commandType, sql, Function(cmd) cmd.ExecuteNonQuery())
    End Sub

    Private Function fill(commandType As CommandType, sql As String) As DataSet
        Dim ds As New DataSet
        execute(commandType, sql, Function(cmd) New SqlDataAdapter(cmd).Fill(ds))
        Return ds
    End Function

    Private Sub execute(commandType As CommandType, sql As String, run As Func(Of SqlCommand, Integer))
        Using cnn As New SqlConnection(connectionString)
            Using cmd As New SqlCommand(sql, cnn)
                cmd.CommandType = commandType
                cmd.Parameters.AddRange(parameters.ToArray)
                cnn.Open()
                Try
                    run(cmd)
                Finally
                    ' Frees the parameters for the next command.
                    cmd.Parameters.Clear()
                End Try
            End Using
        End Using
    End Sub

End Class
