Imports System.Configuration
Imports MySqlConnector

Namespace Cylaza.Mediware.CAS.SqlDataLayer
    ''' <summary>
    ''' Runs SQL against the database of the LeadDb connection string. The parameters are given as
    ''' name and value in turn: "@name", value, "@other", value.
    ''' </summary>
    Friend Module SqlHelper
        ''' <summary>
        ''' Each call opens its own connection from the LeadDb string. The adapter's Fill opens and
        ''' closes it, so no Open is needed. The filled table stays usable after Using disposes the
        ''' connection.
        ''' </summary>
        Friend Function GetDataTable(ByVal sql As String, ByVal ParamArray parameters() As Object) As DataTable
            Using connection As New MySqlConnection(ConfigurationManager.ConnectionStrings("LeadDb").ConnectionString)
                Dim table As New DataTable
                Call New MySqlDataAdapter(CreateCommand(connection, sql, parameters)).Fill(table)
                Return table
            End Using
        End Function

        ''' <summary>
        ''' Unlike Fill, executing a command needs an already open connection. The result is the
        ''' number of rows the statement affected.
        ''' </summary>
        Friend Function ExecuteNonQuery(ByVal sql As String, ByVal ParamArray parameters() As Object) As Integer
            Using connection As New MySqlConnection(ConfigurationManager.ConnectionStrings("LeadDb").ConnectionString)
                connection.Open()
                Return CreateCommand(connection, sql, parameters).ExecuteNonQuery()
            End Using
        End Function

        Private Function CreateCommand(ByVal connection As MySqlConnection, ByVal sql As String, ByVal parameters() As Object) As MySqlCommand
            Dim command As New MySqlCommand(sql, connection)
            ' The array is read in pairs: item i is the name and item i + 1 its value. For
            ' example, {"@a", 1, "@b", 2} visits i = 0 and i = 2. An odd-length array puts the
            ' last name's value out of range.
            For i As Integer = 0 To parameters.Length - 1 Step 2
                command.Parameters.AddWithValue(CStr(parameters(i)), parameters(i + 1))
            Next
            Return command
        End Function
    End Module
End Namespace
