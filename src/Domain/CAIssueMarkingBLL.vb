Namespace Cylaza.Mediware.CAS.Domain
    ' Reads the issues sent to an outlet and marks them as received.
    Public Class CAIssueMarkingBLL
        ''' <summary>
        ''' Read once per instance from the "CAS" connection string entry; each method below opens
        ''' its own connection with it and closes it before returning.
        ''' </summary>
        Private ReadOnly strConnection As String = System.Configuration.ConfigurationManager.ConnectionStrings("CAS").ConnectionString

        ''' <summary>
        ''' Lists only the outlet's issues not yet marked, in serial order, so an issue leaves this
        ''' list once SaveIssueMarking has marked it.
        ''' </summary>
        Public Function GetIssuedMarkPending(ByVal strOuCode As String) As DataTable
            Return GetTable("SELECT sislno, issueno, issuedate FROM issue_mast WHERE oucode = @oucode AND NOT marked ORDER BY sislno", "@oucode", strOuCode)
        End Function

        Public Function GetIssuedMarkDetls(ByVal strSislno As String) As DataTable
            ' CInt throws on a non-numeric serial such as "x5" before any query runs, so the
            ' caller gets an exception, not an empty table.
            Return GetTable("SELECT sislno, item, qty FROM issue_detl WHERE sislno = @sislno", "@sislno", CInt(strSislno))
        End Function

        ' Marks every listed issue of the outlet, or none when any of them is not pending there.
        Public Function SaveIssueMarking(ByVal lstSislno As List(Of String), ByVal strOuCode As String) As Boolean
            Using con As New NpgsqlConnection(strConnection)
                con.Open()
                ' Every update below runs in this one transaction, so the issues are either all
                ' marked together or not marked at all.
                Using tran As NpgsqlTransaction = con.BeginTransaction()
                    For Each strSislno As String In lstSislno
                        Dim cmd As New NpgsqlCommand("UPDATE issue_mast SET marked = TRUE WHERE sislno = @sislno AND oucode = @oucode AND NOT marked", con, tran)
                        cmd.Parameters.AddWithValue("@sislno", CInt(strSislno))
                        cmd.Parameters.AddWithValue("@oucode", strOuCode)
                        ' Zero rows means the serial is missing, belongs to another outlet or was
                        ' marked already. For serials 5 and 6 where 6 was marked meanwhile, 5 is
                        ' updated, 6 returns 0, and the rollback leaves 5 unmarked too. An empty
                        ' list skips the loop, commits nothing and returns True.
                        If cmd.ExecuteNonQuery() = 0 Then
                            tran.Rollback()
                            Return False
                        End If
                    Next
                    tran.Commit()
                End Using
            End Using
            Return True
        End Function

        Private Function GetTable(ByVal strSql As String, ByVal strParam As String, ByVal objValue As Object) As DataTable
            Dim dt As New DataTable
            Using con As New NpgsqlConnection(strConnection)
                Dim cmd As New NpgsqlCommand(strSql, con)
                cmd.Parameters.AddWithValue(strParam, objValue)
                ' Fill opens and closes the connection itself, which is why the helper never calls
                ' Open.
                Dim da As New NpgsqlDataAdapter(cmd)
                da.Fill(dt)
            End Using
            Return dt
        End Function
    End Class
End Namespace
