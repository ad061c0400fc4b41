' Shows the pending issued markings for the unit code held in Session("CAPHOuCode") and lets the
' user tick rows, view their details and save them. The first request binds the master repeater
' and an empty details repeater. On postback, the details and save handlers read each master row's
' checkbox "rptCheckmark" and hidden field "hidSislno". Details are fetched for every ticked row
' and merged into one table. Saving sends the trimmed ticked values with the same session code
' and, on success, rebinds the master list and clears the details.
Imports System.Data
Imports System.Data.SqlClient
Imports Cylaza.Mediware.CAS.Domain
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls

Partial Class Casualty_CAIssueMarking
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' CheckSession runs on every request, but data is bound only on the first one, so postbacks
    ''' still have the repeater rows and their ticked checkboxes for the button handlers to read.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim objGenFun As New GenFunction
        Dim objSettingsBLL As New SettingsBLL
        objGenFun.CheckSession()
        If Not IsPostBack Then
            LoadIssuedMarking()
        End If


    End Sub

    Private Sub LoadIssuedMarking()
        Dim dt As New DataTable
        Dim dtdetls As New DataTable
        Dim objinfo As CAIssueMarkingBLL = New CAIssueMarkingBLL
        Try
            dt = objinfo.GetIssuedMarkPending(CType(Session("CAPHOuCode"), String))
            ' Both branches bind the same way; an empty table simply renders no rows.
            If dt.Rows.Count > 0 Then
                rptIssuedMast.DataSource = dt
                rptIssuedMast.DataBind()
            Else
                rptIssuedMast.DataSource = dt
                rptIssuedMast.DataBind()
            End If
            ' The details repeater is always reset with an empty table whenever the master list is
            ' reloaded.
            rptrIssueDetl.DataSource = dtdetls
            rptrIssueDetl.DataBind()
            RunScript("scrolltbl();", True)
        Catch ex As Exception
            Dim objgen As New GenFunction
            objgen.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & System.Web.HttpContext.Current.Request.RawUrl, ex, "", "")
            RunScript("ShowError('Error','Couldnot load');")
        End Try
    End Sub

    Protected Sub btnLoadDetls_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnLoadDetls.Click
        LoadIssueMarkingDetls()
    End Sub

    Protected Sub btSave_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btSave.Click
        SaveIssuedMarking()
    End Sub

    ''' <summary>
    ''' Builds one details table from all ticked master rows, appending each later row's results
    ''' with ImportRow, which copies rows into dt's schema.
    ''' </summary>
    Private Sub LoadIssueMarkingDetls()
        Dim dt As New DataTable
        Dim dtdetls As New DataTable
        Dim objinfo As CAIssueMarkingBLL = New CAIssueMarkingBLL
        Try
            Dim Sislno As String
            Dim chk As HtmlInputCheckBox
            With rptIssuedMast
                For intCntr As Integer = 0 To rptIssuedMast.Items.Count - 1
                    chk = CType(.Items(intCntr).FindControl("rptCheckmark"), HtmlInputCheckBox)
                    If chk.Checked = True Then
                        Sislno = CType(.Items(intCntr).FindControl("hidSislno"), HtmlInputHidden).Value
                        dtdetls = objinfo.GetIssuedMarkDetls(Sislno)
                        ' While dt is still empty, it is replaced by a fresh fetch rather than
                        ' appended to, so a ticked row returning zero rows lets the next ticked
                        ' row become the base. Example: A gives 3 rows and B gives 2, so dt ends
                        ' with 5 rows.
                        If dt.Rows.Count <= 0 Then
                            dt = objinfo.GetIssuedMarkDetls(Sislno)
                        Else
                            If dtdetls.Rows.Count > 0 Then
                                For Each row In dtdetls.Rows
                                    dt.ImportRow(row)
                                Next
                            End If
                        End If
                    End If
                Next
            End With
            rptrIssueDetl.DataSource = dt
            rptrIssueDetl.DataBind()
            RunScript("scrolltbl();", True)
        Catch ex As Exception
            Dim objgen As New GenFunction
            objgen.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & System.Web.HttpContext.Current.Request.RawUrl, ex, "", "")
            RunScript("ShowError('Error','Couldnot load');")
        End Try
    End Sub

    ''' <summary>
    ''' Collects the trimmed hidden values of ticked master rows and saves them in one call.
    ''' </summary>
    Private Sub SaveIssuedMarking()
        Dim objinfo As CAIssueMarkingBLL
        Dim dtDetl As DataTable
        Dim lstMarking As List(Of String)
        Try
            objinfo = New CAIssueMarkingBLL
            lstMarking = New List(Of String)
            dtDetl = New DataTable
            Dim chk As HtmlInputCheckBox
            With rptIssuedMast
                For intCntr As Integer = 0 To rptIssuedMast.Items.Count - 1
                    chk = CType(.Items(intCntr).FindControl("rptCheckmark"), HtmlInputCheckBox)
                    If chk.Checked = True Then
                        lstMarking.Add(CType(.Items(intCntr).FindControl("hidSislno"), HtmlInputHidden).Value.Trim())
                    End If
                Next
            End With

            ' With nothing ticked, SaveIssueMarking is never called and only a message is shown.
            If lstMarking.Count > 0 Then
                If objinfo.SaveIssueMarking(lstMarking, CType(Session("CAPHOuCode"), String)) Then
                    RunScript("ShowSuccess('Data updated successfully');")
                    LoadIssuedMarking()
                    ' dtDetl is still the empty table created above, so this clears the details
                    ' after a successful save.
                    rptrIssueDetl.DataSource = dtDetl
                    rptrIssueDetl.DataBind()
                Else
                    RunScript("ShowError('Error','Couldnot save');")
                    RunScript("scrolltbl();", True)
                End If
            Else
                RunScript("ShowError('Error','Please select atleast one');")
                RunScript("scrolltbl();", True)
            End If
        Catch ex As Exception
            Dim objgen As New GenFunction
            objgen.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & System.Web.HttpContext.Current.Request.RawUrl, ex, "", "")
            RunScript("ShowError('Error','Couldnot save');")
        End Try
    End Sub

    ''' <summary>
    ''' When addScriptTag is True, the script is wrapped in a jQuery document-ready handler so it
    ''' runs after the page DOM exists.
    ''' </summary>
    Private Sub RunScript(ByVal Script As String, Optional addScriptTag As Boolean = False)
        If addScriptTag = True Then
            Script = "$(document).ready(function() { " & _
                "  " & Script & _
                "});"
        End If
        ' The key joins a seconds-resolution timestamp with Rnd's next value, so blocks registered
        ' in the same request normally get distinct keys. A repeated key would cause the later
        ' block to be ignored. The final True makes ScriptManager add the script tags itself.
        ScriptManager.RegisterClientScriptBlock(Me, Me.GetType(), DateTime.Now.ToString("yyyyMMddHHmmss") & Rnd(1500), Script, True)
    End Sub
End Class
