' The screen's jobs, through HTTP as a browser posts them, against the site that `./site start` serves.
Public Class IssueMarkingTests
    ''' <summary>
    ''' Gives each test instance its own outlet code: "T" plus eight hex digits. Rows from other
    ''' tests or earlier runs then stay off this outlet's screen.
    ''' </summary>
    Private ReadOnly OuCode As String = "T" & Guid.NewGuid().ToString("N").Substring(0, 8)
    ''' <summary>
    ''' The cookie container keeps the session cookie between requests, so the outlet code set at
    ''' sign-in holds for later posts.
    ''' </summary>
    Private ReadOnly Client As New HttpClient(New HttpClientHandler With {.CookieContainer = New CookieContainer}) With {.BaseAddress = New Uri("http://127.0.0.1:8080/")}

    ''' <summary>
    ''' Each value becomes parameter p0, p1 and so on in order. The call returns the first column of
    ''' the first row, or nothing for a statement without rows.
    ''' </summary>
    Private Function Sql(ByVal strSql As String, ByVal ParamArray values() As Object) As Object
        Using con As New NpgsqlConnection("Host=127.0.0.1;Database=cas;Username=cas;Password=cas")
            con.Open()
            Dim cmd As New NpgsqlCommand(strSql, con)
            For i As Integer = 0 To values.Length - 1
                cmd.Parameters.AddWithValue("p" & i, values(i))
            Next
            Return cmd.ExecuteScalar()
        End Using
    End Function

    Private Function AddIssue(ByVal issueNo As String, ByVal ParamArray items() As String) As Integer
        ' RETURNING hands back the generated serial as the scalar result.
        Dim sislno As Integer = Sql("INSERT INTO issue_mast (issueno, oucode) VALUES (@p0, @p1) RETURNING sislno", issueNo, OuCode)
        For Each item As String In items
            ' Each item is inserted with quantity 1, with the values in the column order of
            ' issue_detl.
            Sql("INSERT INTO issue_detl VALUES (@p0, @p1, 1)", sislno, item)
        Next
        Return sislno
    End Function

    Private Function Post(ByVal page As String, ByVal fields As Dictionary(Of String, String)) As String
        ' Blocks on the results. The body returned is the one after any redirects have been
        ' followed.
        Return Client.PostAsync(page, New FormUrlEncodedContent(fields)).Result.Content.ReadAsStringAsync().Result
    End Function

    Private Function SignIn() As String
        ' The sign-in stub redirects to the marking screen, so this returns that screen's HTML for
        ' the new outlet.
        Return Post("SignIn.aspx", New Dictionary(Of String, String) From {{"OuCode", OuCode}})
    End Function

    ' Posts the page back with the button pressed and the rows of the given serial numbers ticked.
    Private Function PostBack(ByVal html As String, ByVal button As String, ByVal ParamArray ticked() As String) As String
        ' The button's name in the form data is what makes the page run that button's click.
        Dim fields As New Dictionary(Of String, String) From {{button, button}}
        ' Copies every matched input, hidden fields included, so the page's own state goes back
        ' with the post.
        For Each m As Match In Regex.Matches(html, "name=""([^""]+)"" id=""\w+"" (?:type=""hidden"" )?value=""([^""]*)""")
            fields(m.Groups(1).Value) = m.Groups(2).Value
            ' A matched field whose value is a ticked serial, such as "…$hidSislno" with value
            ' "12", also sends "…$rptCheckmark" as "on" to tick that row.
            If ticked.Contains(m.Groups(2).Value) Then fields(m.Groups(1).Value.Replace("hidSislno", "rptCheckmark")) = "on"
        Next
        Return Post("CAIssueMarking.aspx", fields)
    End Function

    <Fact>
    Public Sub OpenListsOnlyTheOutletsPendingIssues()
        AddIssue("Own" & OuCode)
        ' One issue is marked and one is moved to outlet B; only the own pending issue may appear.
        Sql("UPDATE issue_mast SET marked = TRUE WHERE sislno = @p0", AddIssue("Done" & OuCode))
        Sql("UPDATE issue_mast SET oucode = 'B' WHERE sislno = @p0", AddIssue("Other" & OuCode))
        Dim html As String = SignIn()
        Assert.Contains("Own" & OuCode, html)
        Assert.DoesNotContain("Done" & OuCode, html)
        Assert.DoesNotContain("Other" & OuCode, html)
        Assert.Contains("onclick=""window.close();", html)
    End Sub

    <Fact>
    Public Sub WithoutSessionGoesToSignIn()
        ' The final request URI shows where the redirects ended.
        Assert.Equal("/SignIn.aspx", Client.GetAsync("CAIssueMarking.aspx").Result.RequestMessage.RequestUri.AbsolutePath)
    End Sub

    <Fact>
    Public Sub LoadShowsTheItemsOfTickedIssuesAndNoneWhenNothingIsTicked()
        Dim first As Integer = AddIssue("A", "Gauze", "Saline")
        Dim second As Integer = AddIssue("B", "Gloves")
        AddIssue("C", "Syringe")
        Dim html As String = PostBack(SignIn(), "btnLoadDetls", first, second)
        Assert.Contains("<td>Gauze</td>", html)
        Assert.Contains("<td>Saline</td>", html)
        Assert.Contains("<td>Gloves</td>", html)
        Assert.DoesNotContain("<td>Syringe</td>", html)
        ' Posting the loaded page again with nothing ticked must clear the item rows.
        Assert.DoesNotContain("<td>Gauze</td>", PostBack(html, "btnLoadDetls"))
    End Sub

    <Fact>
    Public Sub SaveMarksTheTickedIssues()
        Dim first As Integer = AddIssue("First" & OuCode)
        Dim second As Integer = AddIssue("Second" & OuCode)
        Dim html As String = PostBack(SignIn(), "btSave", first, second)
        Assert.Contains("ShowSuccess('Data updated successfully')", html)
        Assert.DoesNotContain("First" & OuCode, html)
        Assert.DoesNotContain("Second" & OuCode, html)
        ' count(*) comes back as a bigint, hence the Long zero.
        Assert.Equal(0L, Sql("SELECT count(*) FROM issue_mast WHERE oucode = @p0 AND NOT marked", OuCode))
    End Sub

    <Fact>
    Public Sub SaveWithNothingTickedAsksForOne()
        AddIssue("A")
        Assert.Contains("ShowError('Error','Please select atleast one')", PostBack(SignIn(), "btSave"))
    End Sub

    <Fact>
    Public Sub SaveOfAnIssueMarkedMeanwhileMarksNothing()
        Dim first As Integer = AddIssue("A")
        Dim second As Integer = AddIssue("B")
        Dim html As String = SignIn()
        ' Marked after the page was drawn, so the page still offers it. The save's update then
        ' hits zero rows and rolls back the first.
        Sql("UPDATE issue_mast SET marked = TRUE WHERE sislno = @p0", second)
        Assert.Contains("ShowError('Error','Couldnot save')", PostBack(html, "btSave", first, second))
        Assert.False(Sql("SELECT marked FROM issue_mast WHERE sislno = @p0", first))
    End Sub

    <Fact>
    Public Sub SaveAndOpenThatFailInTheDatabaseSaySo()
        Dim sislno As Integer = AddIssue("A")
        Dim html As String = SignIn()
        ' Without SELECT the update's condition and the pending query both fail. The Finally block
        ' restores the grant even when an assert fails.
        Sql("REVOKE SELECT ON issue_mast FROM cas")
        Try
            Assert.Contains("ShowError('Error','Couldnot save')", PostBack(html, "btSave", sislno))
            Assert.Contains("ShowError('Error','Couldnot load')", Client.GetAsync("CAIssueMarking.aspx").Result.Content.ReadAsStringAsync().Result)
        Finally
            Sql("GRANT SELECT ON issue_mast TO cas")
        End Try
        Assert.False(Sql("SELECT marked FROM issue_mast WHERE sislno = @p0", sislno))
    End Sub

    <Fact>
    Public Sub FailedLoadIsWrittenToTheLogFile()
        Dim sislno As Integer = AddIssue("A", "Gauze")
        ' Prefixing the hidden serial with "x" makes the detail load fail in CInt; the tick
        ' matches the altered value.
        Assert.Contains("ShowError('Error','Couldnot load')", PostBack(SignIn().Replace("value=""" & sislno & """", "value=""x" & sislno & """"), "btnLoadDetls", "x" & sislno))
        ' The path climbs from the test output folder up to the site's App_Data log.
        Dim log As String = IO.File.ReadAllText(AppContext.BaseDirectory & "../../../../src/App_Data/ErrorLog.txt")
        Assert.Contains("Method : LoadIssueMarkingDetls", log)
        Assert.Contains("""x" & sislno & """", log)
    End Sub
End Class
