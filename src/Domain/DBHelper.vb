Imports Npgsql
Imports Cylaza.Mediware.CAS.Core

Namespace Cylaza.Mediware.CAS.Domain
    'Runs SQL on the database that the connection string OPConsult names; the values go in as @p0, @p1, ...
    Friend Class DBHelper
        Private Shared Function CreateCommand(ByVal sSql As String, ByVal arrValues() As Object) As NpgsqlCommand
            Dim cmd As New NpgsqlCommand(sSql, New NpgsqlConnection(ConfigurationManager.ConnectionStrings("OPConsult").ConnectionString))
            For i As Integer = 0 To arrValues.Length - 1
                cmd.Parameters.AddWithValue("p" & i, If(arrValues(i), DBNull.Value))
            Next
            cmd.Connection.Open()
            Return cmd
        End Function

        Public Shared Function GetDataTable(ByVal sSql As String, ByVal ParamArray arrValues() As Object) As DataTable
            Dim dtResult As New DataTable
            Using cmd As NpgsqlCommand = CreateCommand(sSql, arrValues)
                Using reader As NpgsqlDataReader = cmd.ExecuteReader
                    dtResult.Load(reader)
                End Using
                cmd.Connection.Close()
            End Using
            Return dtResult
        End Function

        'True when a row changed; a failure is logged and gives False
        Public Shared Function Execute(ByVal sSql As String, ByVal ParamArray arrValues() As Object) As Boolean
            Dim bRet As Boolean
            Try
                Using cmd As NpgsqlCommand = CreateCommand(sSql, arrValues)
                    bRet = cmd.ExecuteNonQuery > 0
                    cmd.Connection.Close()
                End Using
            Catch ex As Exception
                Dim oGenFun As New GenFunction
                oGenFun.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message, ex, "", "")
                bRet = False
            End Try
            Return bRet
        End Function

        Public Shared Function GetString(ByVal sSql As String, ByVal sDefault As String, ByVal ParamArray arrValues() As Object) As String
            Dim dtResult As DataTable = GetDataTable(sSql, arrValues)
            If dtResult.Rows.Count = 0 OrElse IsDBNull(dtResult.Rows(0)(0)) Then Return sDefault
            Return dtResult.Rows(0)(0).ToString.Trim
        End Function
    End Class
End Namespace
