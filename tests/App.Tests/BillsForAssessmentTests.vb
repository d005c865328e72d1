Imports System.Net
Imports System.Net.Http
Imports System.Text.RegularExpressions
Imports Npgsql
Imports Xunit

'Runs against the site that "bash run.sh" serves; empties the tables and loads its own rows first.
Public Class BillsForAssessmentTests

    Const Site As String = "http://127.0.0.1:8080/"
    ''' <summary>
    ''' Asks for surgeries S1 and S2, room category RC1 and reason R1. These fill the labels, and
    ''' they filter only when a test posts the matching checkbox.
    ''' </summary>
    Const PageUrl As String = "PAssessment/BillsForAssessment.aspx?SURFILTER=S1,S2&RoomCatCode=RC1&ADMNFILTER=R1"
    ''' <summary>
    ''' A shared initialiser runs once, before the class is first used, so every test sees the same
    ''' rows; the constructor's assert forces it to run.
    ''' </summary>
    Shared ReadOnly Loaded As Boolean = LoadData()

    Private ReadOnly Client As HttpClient

    ''' <summary>
    ''' xUnit builds a new instance for each test, so each test gets its own signed-in client and
    ''' session.
    ''' </summary>
    Public Sub New()
        Assert.True(Loaded)
        Client = SignedIn()
    End Sub

    'Bills IP01..IP20 discharged 30-g days ago: RC1 when g is even, R1 when g is a multiple of 3, D1 of 4;
    'S1 in IP01 and IP03, S2 in IP02 and IP03. IP99, out of the default range, matches every filter.
    Private Shared Function LoadData() As Boolean
        ' Writes straight to the database the site reads, not through the site.
        Using oConn As New NpgsqlConnection("Host=127.0.0.1;Port=5433;Database=postgres;Username=postgres")
            oConn.Open()
            ' Binds the arguments in order as @p0, @p1 and so on.
            Dim Exec = Sub(sSql As String, oArgs As Object())
                           Using oCmd As New NpgsqlCommand(sSql, oConn)
                               For i As Integer = 0 To oArgs.Length - 1
                                   oCmd.Parameters.AddWithValue("p" & i, oArgs(i))
                               Next
                               oCmd.ExecuteNonQuery()
                           End Using
                       End Sub
            ' Truncating first makes the row counts below exact, whatever earlier runs left
            ' behind.
            Exec("TRUNCATE SURGERY, ADMISSIONREASON, ROOMCATEGORY, DIAGNOSIS, IPADMISSION, IPSURGERY, DISCHARGEBILL", {})
            Exec("INSERT INTO SURGERY VALUES ('S1', @p0), ('S2', @p1)", {"Appendectomy", "Cholecystectomy"})
            Exec("INSERT INTO ADMISSIONREASON VALUES ('R1', @p0), ('R2', @p1)", {"Emergency", "Planned"})
            Exec("INSERT INTO ROOMCATEGORY VALUES ('RC1', @p0), ('RC2', @p1)", {"General Ward", "Private Room"})
            Exec("INSERT INTO DIAGNOSIS VALUES ('D1', @p0), ('D2', @p1)", {"Acute appendicitis", "Gallstones"})
            For g As Integer = 1 To 20
                ' For g = 12 this gives IP12, admitted 28 and discharged 18 days ago, with RC1, R1
                ' and D1, since 12 is even and a multiple of both 3 and 4.
                Exec("INSERT INTO IPADMISSION VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6)",
                     {"IP" & g.ToString("00"), "PT" & g, Today.AddDays(-40 + g), Today.AddDays(-30 + g),
                      If(g Mod 2 = 0, "RC1", "RC2"), If(g Mod 3 = 0, "R1", "R2"), If(g Mod 4 = 0, "D1", "D2")})
            Next
            ' Discharged 700 days ago, so it shows only when the from date is empty.
            Exec("INSERT INTO IPADMISSION VALUES ('IP99', 'PT99', @p0, @p1, 'RC1', 'R1', 'D1')", {Today.AddDays(-800), Today.AddDays(-700)})
            Exec("INSERT INTO IPSURGERY VALUES ('IP01', 'S1'), ('IP02', 'S2'), ('IP03', 'S1'), ('IP03', 'S2'), ('IP99', 'S1')", {})
            ' Every admission gets the same five amounts; the expected texts assume a hospital
            ' decimal setting of 2, since 33.333 must show as 33.33.
            Exec("INSERT INTO DISCHARGEBILL SELECT IP_NO, @p0, @p1, @p2, @p3, @p4 FROM IPADMISSION", {1234.5D, 100D, 20.25D, 33.333D, 7D})
        End Using
        Return True
    End Function

    Private Shared Function NewClient(bRedirect As Boolean) As HttpClient
        ' Without auto-redirect, a test can read the 302 response and its Location header itself.
        Return New HttpClient(New HttpClientHandler With {.AllowAutoRedirect = bRedirect}) With {.BaseAddress = New Uri(Site)}
    End Function

    Private Shared Function Post(oClient As HttpClient, sUrl As String, sHtml As String, oFields As Dictionary(Of String, String)) As HttpResponseMessage
        ' Copies ASP.NET's hidden fields, such as view state and event validation, HTML-decoded,
        ' unless the caller set them, so the server takes the post as a postback of that page.
        For Each m As Match In Regex.Matches(sHtml, "name=""(__\w+)"" id=""\w+"" value=""([^""]*)""")
            If Not oFields.ContainsKey(m.Groups(1).Value) Then oFields(m.Groups(1).Value) = WebUtility.HtmlDecode(m.Groups(2).Value)
        Next
        Return oClient.PostAsync(sUrl, New FormUrlEncodedContent(oFields)).Result
    End Function

    Private Shared Function SignIn(oClient As HttpClient, sName As String) As HttpResponseMessage
        Dim oLogin As HttpResponseMessage = oClient.GetAsync(PageUrl).Result
        ' Without a session the GET ends at the sign-in page. That URL is the final request URI
        ' when redirects are followed and the Location header when they are not, and it keeps
        ' ReturnUrl for the form post.
        Dim sUrl As String = If(oLogin.Headers.Location, oLogin.RequestMessage.RequestUri).ToString()
        Return Post(oClient, sUrl, oClient.GetStringAsync(sUrl).Result, New Dictionary(Of String, String) From {{"txtUserName", sName}, {"btnLogin", "Sign in"}})
    End Function

    Private Shared Function SignedIn() As HttpClient
        Dim oClient As HttpClient = NewClient(True)
        ' Fails unless sign-in and the followed redirect back both end in success.
        SignIn(oClient, "nurse").EnsureSuccessStatusCode()
        Return oClient
    End Function

    'Posts the page back with its own hidden fields, the default discharge range and oFields.
    Private Function PostBack(oFields As Dictionary(Of String, String)) As String
        Dim sHtml As String = Client.GetStringAsync(PageUrl).Result
        For Each sBox As String In {"txtFrmDischarge", "txtToDischarge"}
            ' Takes the dates the page rendered unless the test sets them, so only the field under
            ' test changes; an empty value clears that bound.
            If Not oFields.ContainsKey(sBox) Then oFields(sBox) = Regex.Match(sHtml, "id=""" & sBox & """[^>]*value=""([^""]*)""").Groups(1).Value
        Next
        ' Targets the search button so that its click handler reloads the list; the pager test
        ' overrides this.
        If Not oFields.ContainsKey("__EVENTTARGET") Then oFields("__EVENTTARGET") = "btnSearchBillsAssessment"
        Return Post(Client, PageUrl, sHtml, oFields).Content.ReadAsStringAsync().Result
    End Function

    'The grid's bill rows, each as its cells' texts.
    Private Shared Function Rows(sHtml As String) As List(Of String())
        ' Only rows with class odd or even are bills, which leaves out the header and pager rows;
        ' inner tags are stripped from each cell.
        Return Regex.Matches(sHtml, "<tr class=""(?:odd|even)"">(.*?)</tr>", RegexOptions.Singleline).
            Select(Function(m) Regex.Matches(m.Groups(1).Value, "<td[^>]*>(.*?)</td>", RegexOptions.Singleline).
                Select(Function(c) Regex.Replace(c.Groups(1).Value, "<[^>]+>", "").Trim()).ToArray()).ToList()
    End Function

    Private Shared Function IpNos(sHtml As String) As String
        ' Column 2 is the IP number and column 0 is the row number.
        Return String.Join(",", Rows(sHtml).Select(Function(r) r(2)))
    End Function

    Private Shared Function Label(sHtml As String, sId As String) As String
        Return Regex.Match(sHtml, "<label id=""" & sId & """[^>]*>([^<]*)</label>").Groups(1).Value.Trim()
    End Function

    <Fact>
    Public Sub OpenListShowsBillsOfTheLastYearWithAmountsAndLabels()
        Dim sHtml As String = Client.GetStringAsync(PageUrl).Result
        ' The from box defaults to one year ago.
        Assert.Contains("value=""" & Today.AddYears(-1).ToString("dd/MM/yyyy") & """", sHtml)
        Dim lstRows = Rows(sHtml)
        ' Twenty bills fall in the default year and IP99 does not; the first page shows 17 of
        ' them.
        Assert.Equal(17, lstRows.Count)
        ' IP01 is in RC2, so its room reads Private Room; the amounts show two decimals with
        ' grouping.
        Assert.Equal({"1", "PT1", "IP01", Today.AddDays(-39).ToString("dd/MM/yyyy"), Today.AddDays(-29).ToString("dd/MM/yyyy"),
                      "Private Room", "1,234.50", "100.00", "20.25", "33.33", "7.00"}, lstRows(0))
        ' No checkbox is ticked, yet each label names its requested code.
        Assert.Equal("Appendectomy , Cholecystectomy", Label(sHtml, "lblSurgery"))
        Assert.Equal("General Ward", Label(sHtml, "lblRmCategory"))
        Assert.Equal("Emergency", Label(sHtml, "lblAdmnRsn"))
    End Sub

    <Theory>
    <InlineData("txtFrmDischarge", "-18", "IP12,IP13,IP14,IP15,IP16,IP17,IP18,IP19,IP20")>
    <InlineData("txtFrmDischarge", "", "IP99,IP01,IP02,IP03,IP04,IP05,IP06,IP07,IP08,IP09,IP10,IP11,IP12,IP13,IP14,IP15,IP16")>
    <InlineData("txtToDischarge", "", "IP01,IP02,IP03,IP04,IP05,IP06,IP07,IP08,IP09,IP10,IP11,IP12,IP13,IP14,IP15,IP16,IP17")>
    <InlineData("hidDiagCode", "D1", "IP04,IP08,IP12,IP16,IP20")>
    <InlineData("ChkSurgery", "on", "IP01,IP02,IP03")>
    <InlineData("chkRomCat", "on", "IP02,IP04,IP06,IP08,IP10,IP12,IP14,IP16,IP18,IP20")>
    <InlineData("chkAdmnReason", "on", "IP03,IP06,IP09,IP12,IP15,IP18")>
    Public Sub SearchNarrowsTheListByEachFilter(sField As String, sValue As String, sExpected As String)
        ' The from offset is in days: -18 keeps discharges from 18 days ago onward, so g runs from
        ' 12 to 20. An empty from date keeps only the upper bound and brings IP99 first; an empty
        ' to date keeps only the lower bound.
        If sField = "txtFrmDischarge" AndAlso sValue <> "" Then sValue = Today.AddDays(CInt(sValue)).ToString("dd/MM/yyyy")
        Assert.Equal(sExpected, IpNos(PostBack(New Dictionary(Of String, String) From {{sField, sValue}})))
    End Sub

    <Fact>
    Public Sub PageTwoContinuesFromTheEighteenthBill()
        ' Page$2 asks the grid for its second page, where rows 18 to 20 of the 20 bills remain.
        Dim lstRows = Rows(PostBack(New Dictionary(Of String, String) From {{"__EVENTTARGET", "grdResults"}, {"__EVENTARGUMENT", "Page$2"}}))
        Assert.Equal({"18,IP18", "19,IP19", "20,IP20"}, lstRows.Select(Function(r) r(0) & "," & r(2)))
    End Sub

    <Fact>
    Public Sub NothingFoundWarns()
        ' A range with no discharges binds an empty grid and registers the warning script.
        Dim sHtml As String = PostBack(New Dictionary(Of String, String) From {{"txtFrmDischarge", "01/01/2000"}, {"txtToDischarge", "02/01/2000"}})
        Assert.Empty(Rows(sHtml))
        Assert.Contains("ShowError('Warning','No Bills Found');", sHtml)
    End Sub

    <Fact>
    Public Sub SessionGuardSendsToSignInAndBack()
        Dim oClient As HttpClient = NewClient(False)
        Dim oFirst As HttpResponseMessage = oClient.GetAsync(PageUrl).Result
        Assert.Equal(HttpStatusCode.Found, oFirst.StatusCode)
        ' Case is ignored because the two URL encoders may differ in the case of their escape hex
        ' digits.
        Assert.Equal("/Login.aspx?ReturnUrl=" & WebUtility.UrlEncode("/" & PageUrl), oFirst.Headers.Location.ToString(), ignoreCase:=True)
        ' An empty user name is expected to leave the sign-in page up with its message.
        Dim oEmpty As HttpResponseMessage = SignIn(oClient, "")
        Assert.Equal(HttpStatusCode.OK, oEmpty.StatusCode)
        Assert.Contains("Enter a user name.", oEmpty.Content.ReadAsStringAsync().Result)
        ' Signing in as nurse redirects to the ReturnUrl, which is this page.
        Assert.Equal("/" & PageUrl, SignIn(oClient, "nurse").Headers.Location.ToString())
        Assert.Equal(17, Rows(oClient.GetStringAsync(PageUrl).Result).Count)
    End Sub

    <Theory>
    <InlineData("PAssessment/BillsForAssessment.aspx?SURFILTER=")>
    <InlineData("PAssessment/BillsForAssessment.aspx?SURFILTER=S9&RoomCatCode=RC9&ADMNFILTER=R9")>
    Public Sub AbsentOrUnknownCodesAreSaidSo(sUrl As String)
        ' An empty SURFILTER gives one empty code and no room or reason keys, and unknown codes
        ' find no rows; either way every label shows its fallback text.
        Dim sHtml As String = Client.GetStringAsync(sUrl).Result
        Assert.Equal("No Surgery Selected !", Label(sHtml, "lblSurgery"))
        Assert.Equal("No Room Found !", Label(sHtml, "lblRmCategory"))
        Assert.Equal("No Admission Reason Found !", Label(sHtml, "lblAdmnRsn"))
    End Sub

    <Fact>
    Public Sub DiagnosisPageMethodMatchesAnyPartOfTheDescription()
        Dim oBody As New StringContent("{""prefixText"":""GALL""}", Text.Encoding.UTF8, "application/json")
        ' Calls the page method with a JSON body; GALL matches Gallstones regardless of case, and
        ' the result arrives wrapped in d.
        Dim sJson As String = Client.PostAsync("PAssessment/BillsForAssessment.aspx/GetDiagnosis", oBody).Result.Content.ReadAsStringAsync().Result
        Assert.Equal("{""d"":[[""D2"",""Gallstones""]]}", sJson)
    End Sub

End Class
