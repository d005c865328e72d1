Imports System.Web
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Web.UI
Imports Cylaza.Sysatro.CAS.Core
Imports Cylaza.Sysatro.CAS.Domain
Imports System.Security

Partial Public Class PAssessment_BillsForAssessment
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState


    Private sClinicalUser As String = ""

    ''' <summary>
    ''' Defaults and the first load happen only on the first request; on postbacks the button or
    ''' pager handler, which runs after Load, reloads the list.
    ''' </summary>
    Protected Sub Page_Load(sender As Object, e As System.EventArgs) Handles Me.Load

        Dim GF As New GenFunction
        If Not IsPostBack Then

            ' Only the first request checks the session; a redirect here ends the request before
            ' any query runs.
            GF.CheckSession()
            ' Defaults to the year up to today, written as dd/MM/yyyy in the invariant culture so
            ' that ConvertToDate reads them back.
            If txtToDischarge.Value = "" Then
                txtToDischarge.Value = Today.Date.ToString("dd/MM/yyyy", System.Globalization.CultureInfo.InvariantCulture)
                txtFrmDischarge.Value = Today.Date.AddYears(-1).ToString("dd/MM/yyyy", System.Globalization.CultureInfo.InvariantCulture)
            End If

            LoadBillsForAssessment()
        End If

        ' Registered on every request, postbacks included, because registered script blocks are
        ' not kept between requests.
        GF.RunScript(Me, "FromDatePicker();ToDatePicker();", True)
        txtDiagnosis.Focus()

    End Sub

    ''' <summary>
    ''' Reads the query-string codes and the form fields, fills the three description labels, builds
    ''' the filters and binds the grid. A code from the query string filters only when its checkbox
    ''' is ticked, but its label is filled either way.
    ''' </summary>
    Private Sub LoadBillsForAssessment()

        Dim HPDto As HospitalDto
        Dim HPBll As New HospitalBLL
        Dim HPCrit As New Criteria
        ' Takes the decimal setting of the first hospital row, so at least one HOSPITAL row must
        ' exist or the indexing throws.
        HPDto = HPBll.Retrieve(HPCrit)(0)

        Dim iDisplayDecimal As Integer = HPDto.HospitalDecimal

        Dim dtResults As DataTable
        Dim BllPAssessment As New PAssessmentBLL
        Dim GF As New GenFunction
        Dim dtfrmdischarge, dtTodischarge As Date
        Dim sDateCrit As String = ""
        Dim sSurgery As String = ""
        ' For example, SURFILTER=S1,S2 gives {"S1","S2"}; an empty value gives a single empty
        ' code, which finds no description.
        Dim sSurgCode As String() = Request("SURFILTER").Split(New Char() {","c})
        Dim salldesc As String = ""
        Dim sAdmnReason As String = ""
        Dim sRoomCat As String = ""

        For i As Integer = 0 To sSurgCode.Length - 1
            If ChkSurgery.Checked = True Then

                ' Builds the quoted IN list, for example 'S1','S2', doubling any single quote
                ' inside a code.
                sSurgery = If(sSurgery = "", "'" & sSurgCode(i).Replace("'", "''") & "'", sSurgery & ",'" & sSurgCode(i).Replace("'", "''") & "'")

            End If
            Dim dtsalldesc As DataTable
            ' Every requested code is looked up for the label, whether or not the box is ticked.
            dtsalldesc = BllPAssessment.GetAllSurgerysDT(" AND A.SR_CODE ='" & sSurgCode(i).Replace("'", "''") & "' ")
            If dtsalldesc.Rows.Count > 0 Then
                salldesc = salldesc + dtsalldesc.Rows(0).Item("SRC_DESC") + " , "
            End If

        Next
        ' Request searches the query string, the form and other collections; a missing key gives
        ' Nothing and the fallback text.
        If Not IsNothing(Request("ADMNFILTER")) Then
            If chkAdmnReason.Checked = True Then
                sAdmnReason = Request("ADMNFILTER")
            End If
            Dim dtRsn As DataTable = BllPAssessment.GetAdmissionReason("", " and RS_CODE='" & Request("ADMNFILTER").Trim.Replace("'", "''") & "'")
            If dtRsn.Rows.Count > 0 Then
                lblAdmnRsn.InnerText = CStr(dtRsn.Rows(0).Item("RSC_DESC"))
            Else
                lblAdmnRsn.InnerText = "No Admission Reason Found !"
            End If
        Else
            lblAdmnRsn.InnerText = "No Admission Reason Found !"
        End If


        ' With both dates valid the result is " BETWEEN TO_DATE(from,..) AND TO_DATE(to,..) ";
        ' only a valid to date gives " <= TO_DATE(..) "; only a valid from date turns BETWEEN into
        ' " >= "; neither adds no date condition.
        If GF.ConvertToDate(txtFrmDischarge.Value.Trim, dtfrmdischarge, "dd/MM/yyyy") Then
            sDateCrit = " BETWEEN TO_DATE('" & dtfrmdischarge.ToString("dd/MM/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "','dd/MM/yyyy') "
        End If
        If GF.ConvertToDate(txtToDischarge.Value.Trim, dtTodischarge, "dd/MM/yyyy") Then
            sDateCrit = If(sDateCrit = "", " <= ", sDateCrit & " AND ") & "TO_DATE('" & dtTodischarge.ToString("dd/MM/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "','dd/MM/yyyy') "
        ElseIf sDateCrit <> "" Then
            sDateCrit = sDateCrit.Replace(" BETWEEN ", " >= ")
        End If

        ' Follows the same pattern as the admission reason: it filters only when chkRomCat is
        ' ticked and takes the label from the ROOMCATEGORY row.
        If Not IsNothing(Request("RoomCatCode")) Then
            If chkRomCat.Checked = True Then
                sRoomCat = Request("RoomCatCode")
            End If
            Dim dtRcat As DataTable = BllPAssessment.GetRoomType("", " and  A.RC_CODE='" & Request("RoomCatCode").Replace("'", "''") & "'", "")
            If dtRcat.Rows.Count > 0 Then
                lblRmCategory.InnerText = CStr(dtRcat.Rows(0).Item("RCC_DESC"))
            Else
                lblRmCategory.InnerText = "No Room Found !"
            End If
        Else
            lblRmCategory.InnerText = "No Room Found !"
        End If

        Dim sDiagCode As String = ""
        ' An empty hidden diagnosis code adds no diagnosis filter.
        If hidDiagCode.Value.Trim.Length > 0 Then
            sDiagCode = hidDiagCode.Value.Trim
        End If
        If (salldesc.Trim.Length > 0) Then
            ' salldesc ends with " , ". Cutting one character from its trimmed length drops the
            ' last comma, so "A , B , " shows as "A , B ".
            lblSurgery.InnerText = salldesc.Substring(0, salldesc.Trim.Length - 1)
        Else
            lblSurgery.InnerText = "No Surgery Selected !"
        End If

        dtResults = BllPAssessment.GetBillsForAssessment(sDateCrit, sSurgery, sAdmnReason, sRoomCat, sDiagCode)
        If dtResults.Rows.Count > 0 Then
            ' Shows the results panel on the client once the document is ready.
            GF.RunScript(Me, "$('#divItemSelection').show();", True)
            grdResults.DataSource = dtResults
            grdResults.DataBind()
            For nRow As Integer = 0 To grdResults.Rows.Count - 1
                ' Cells 6 to 10 hold the five amounts. With 2 decimals, 1234.5 shows as 1,234.50
                ' and 33.333 shows as 33.33.
                grdResults.Rows(nRow).Cells(6).Text = FormatNumber(grdResults.Rows(nRow).Cells(6).Text, iDisplayDecimal)
                grdResults.Rows(nRow).Cells(7).Text = FormatNumber(grdResults.Rows(nRow).Cells(7).Text, iDisplayDecimal)
                grdResults.Rows(nRow).Cells(8).Text = FormatNumber(grdResults.Rows(nRow).Cells(8).Text, iDisplayDecimal)
                grdResults.Rows(nRow).Cells(9).Text = FormatNumber(grdResults.Rows(nRow).Cells(9).Text, iDisplayDecimal)
                grdResults.Rows(nRow).Cells(10).Text = FormatNumber(grdResults.Rows(nRow).Cells(10).Text, iDisplayDecimal)
            Next
        Else
            ' The empty table is still bound, so the grid clears the rows it showed before.
            grdResults.DataSource = dtResults
            grdResults.DataBind()
            RunScript("ShowError('Warning','No Bills Found');", True)
            GF.RunScript(Me, "FromDatePicker();ToDatePicker();", True)
        End If

    End Sub

    ''' <summary>
    ''' Works like GenFunction.RunScript, but builds the block key differently.
    ''' </summary>
    Private Sub RunScript(Script As String, Optional addScriptTag As Boolean = False)
        If addScriptTag Then
            Script = "$(document).ready(function() {   " & Script & "});"
        End If
        ScriptManager.RegisterClientScriptBlock(Me, Me.GetType(), DateTime.Now.ToString("yyyyMMddHHmmss") & Rnd(1500), Script, True)
    End Sub

    ''' <summary>
    ''' The postback carries the form's dates, checkboxes and diagnosis code, while the query string
    ''' still supplies the codes.
    ''' </summary>
    Protected Sub btnSearchBillsAssessment_Click(sender As Object, e As System.EventArgs) Handles btnSearchBillsAssessment.ServerClick

        LoadBillsForAssessment()

    End Sub

    Protected Sub grdResults_PageIndexChanging(sender As Object, e As System.Web.UI.WebControls.GridViewPageEventArgs) Handles grdResults.PageIndexChanging
        grdResults.PageIndex = e.NewPageIndex
        ' The page index is set before the reload, so the rebind shows the requested page.
        LoadBillsForAssessment()
    End Sub

    'Diagnoses whose description holds the typed text, as [code, description] pairs for the autocomplete of txtDiagnosis.
    <WebMethod()>
    Public Shared Function GetDiagnosis(prefixText As String) As List(Of String())
        Dim lstDiagnosis As New List(Of String())
        ' The text matches anywhere in the description, ignoring case, with at most 20 results;
        ' the page method returns the pairs as JSON arrays under "d".
        For Each drRow As DataRow In New PAssessmentBLL().GetDiagnosis(prefixText).Rows
            lstDiagnosis.Add(New String() {CStr(drRow("DG_CODE")), CStr(drRow("DGC_DESC"))})
        Next
        Return lstDiagnosis
    End Function

End Class
