Namespace Cylaza.Mediware.CAS.Domain
    ''' <summary>
    ''' Fills a DataTable from the dashboard's database (connection string "IPDashboard" in Web.config).
    ''' The values are passed as the parameters @p0, @p1, ... in their order.
    ''' </summary>
    Public Module DBHelper
        Public Function FillTable(ByVal strSql As String, ByVal ParamArray values() As Object) As DataTable
            Dim dt As New DataTable
            Using con As New NpgsqlConnection(ConfigurationManager.ConnectionStrings("IPDashboard").ConnectionString)
                Dim cmd As New NpgsqlCommand(strSql, con)
                For i As Integer = 0 To values.Length - 1
                    cmd.Parameters.AddWithValue("p" & i, If(values(i), DBNull.Value))
                Next
                Dim da As New NpgsqlDataAdapter(cmd)
                da.Fill(dt)
            End Using
            Return dt
        End Function
    End Module
End Namespace
