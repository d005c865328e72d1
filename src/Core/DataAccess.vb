Imports Npgsql

Namespace Cylaza.Sysatro.CAS.Core

    Friend Module DataAccess

        'Runs a query on the database of the "CAS" connection string in web.config.
        Friend Function GetDataTable(sSql As String, ParamArray oParams() As NpgsqlParameter) As DataTable
            Dim dtResult As New DataTable
            Using oConn As New NpgsqlConnection(Configuration.ConfigurationManager.ConnectionStrings("CAS").ConnectionString),
                  oAdapter As New NpgsqlDataAdapter(sSql, oConn)
                oAdapter.SelectCommand.Parameters.AddRange(oParams)
                oAdapter.Fill(dtResult)
            End Using
            Return dtResult
        End Function

    End Module

End Namespace
