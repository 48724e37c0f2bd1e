Imports System.Configuration
Imports Npgsql

Namespace Cylaza.Mediware.CAS.Core
    ''' <summary>
    ''' Opens the blood-bank database named by the "BloodBank" connection string in web.config and
    ''' runs parameterised SQL against it.
    ''' </summary>
    Friend NotInheritable Class DataAccess
        ''' <summary>
        ''' The connection is returned already open. The caller owns it and must dispose it, as
        ''' InsertBloodRequisition does with Using.
        ''' </summary>
        Friend Shared Function Connect() As NpgsqlConnection
            Dim conn As New NpgsqlConnection(ConfigurationManager.ConnectionStrings("BloodBank").ConnectionString)
            conn.Open()
            Return conn
        End Function

        ''' <summary>Adds parameters given as name, value pairs; Nothing and Char(0) go as NULL.</summary>
        Friend Shared Sub AddParameters(ByVal cmd As NpgsqlCommand, ByVal NameValues() As Object)
            ' Walks the array in name/value pairs. An odd count makes NameValues(i + 1) run past
            ' the end and throw.
            For i As Integer = 0 To NameValues.Length - 1 Step 2
                Dim value As Object = NameValues(i + 1)
                ' The DTO's unset Char properties hold Char(0); these become NULL. Any other
                ' character is sent as one-character text.
                If TypeOf value Is Char Then value = If(CChar(value) = ChrW(0), Nothing, CStr(value))
                ' Nothing becomes DBNull.Value, which ADO.NET requires for a SQL NULL.
                cmd.Parameters.AddWithValue(CStr(NameValues(i)), If(value, DBNull.Value))
            Next
        End Sub

        Friend Shared Function GetTable(ByVal Sql As String, ByVal ParamArray NameValues() As Object) As DataTable
            Dim dt As New DataTable
            ' Each call opens and closes its own connection. The DataTable is filled completely
            ' before the connection closes.
            Using conn As NpgsqlConnection = Connect(), cmd As New NpgsqlCommand(Sql, conn)
                AddParameters(cmd, NameValues)
                Using reader As NpgsqlDataReader = cmd.ExecuteReader()
                    dt.Load(reader)
                End Using
            End Using
            Return dt
        End Function

        ''' <summary>
        ''' Runs on the caller's connection and transaction. ExecuteScalar returns the first column
        ''' of the first row, or Nothing when there is none, which the RETURNING checks rely on.
        ''' </summary>
        Friend Shared Function Execute(ByVal conn As NpgsqlConnection, ByVal tx As NpgsqlTransaction, ByVal Sql As String, ByVal ParamArray NameValues() As Object) As Object
            Using cmd As New NpgsqlCommand(Sql, conn, tx)
                AddParameters(cmd, NameValues)
                Return cmd.ExecuteScalar()
            End Using
        End Function
    End Class
End Namespace
