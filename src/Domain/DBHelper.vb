Imports Npgsql
Imports Cylaza.Mediware.CAS.Core

Namespace Cylaza.Mediware.CAS.Domain
    'Runs SQL on the database that the connection string OPConsult names; the values go in as @p0, @p1, ...
    Friend Class DBHelper
        ''' <summary>
        ''' Binds the values by position as p0, p1, ..., turning Nothing into DBNull so it reaches
        ''' SQL as NULL, and opens the connection before handing back the command; the caller's
        ''' Using disposes that connection.
        ''' </summary>
        Private Shared Function CreateCommand(ByVal con As NpgsqlConnection, ByVal sSql As String, ByVal arrValues() As Object) As NpgsqlCommand
            Dim cmd As New NpgsqlCommand(sSql, con)
            For i As Integer = 0 To arrValues.Length - 1
                cmd.Parameters.AddWithValue("p" & i, If(arrValues(i), DBNull.Value))
            Next
            con.Open()
            Return cmd
        End Function

        Private Shared Function NewConnection() As NpgsqlConnection
            Return New NpgsqlConnection(ConfigurationManager.ConnectionStrings("OPConsult").ConnectionString)
        End Function

        ''' <summary>
        ''' Load reads every row before the reader and connection close; errors are not caught here,
        ''' so they reach the caller, unlike Execute.
        ''' </summary>
        Public Shared Function GetDataTable(ByVal sSql As String, ByVal ParamArray arrValues() As Object) As DataTable
            Dim dtResult As New DataTable
            Using con As NpgsqlConnection = NewConnection()
                Using reader As NpgsqlDataReader = CreateCommand(con, sSql, arrValues).ExecuteReader
                    dtResult.Load(reader)
                End Using
            End Using
            Return dtResult
        End Function

        'True when a row changed; a failure is logged and gives False
        Public Shared Function Execute(ByVal sSql As String, ByVal ParamArray arrValues() As Object) As Boolean
            Dim bRet As Boolean
            Try
                Using con As NpgsqlConnection = NewConnection()
                    ' ExecuteNonQuery returns the affected row count, so a key that matches
                    ' nothing gives False without any error.
                    bRet = CreateCommand(con, sSql, arrValues).ExecuteNonQuery > 0
                End Using
            Catch ex As Exception
                Dim oGenFun As New GenFunction
                ' GetCurrentMethod runs inside Execute, so the logged method name is Execute, not
                ' the caller's.
                oGenFun.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message, ex, "", "")
                bRet = False
            End Try
            Return bRet
        End Function

        Public Shared Function GetString(ByVal sSql As String, ByVal sDefault As String, ByVal ParamArray arrValues() As Object) As String
            Dim dtResult As DataTable = GetDataTable(sSql, arrValues)
            ' No row or a null first cell gives sDefault, e.g. LoadRsltReadyStatus answers N for
            ' an unknown visit.
            If dtResult.Rows.Count = 0 OrElse IsDBNull(dtResult.Rows(0)(0)) Then Return sDefault
            ' Only the first column of the first row is read; later rows are ignored.
            Return dtResult.Rows(0)(0).ToString.Trim
        End Function
    End Class
End Namespace
