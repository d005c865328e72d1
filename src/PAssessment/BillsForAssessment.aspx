<%@ Page Language="vb" AutoEventWireup="false" Inherits="PAssessment_BillsForAssessment"
    CodeBehind="~/PAssessment/BillsForAssessment.aspx.vb" %>

<%@ Import Namespace="DatamateFx40.Common" %>

<!doctype html>
<html>
<head runat="server">
    <meta charset="utf-8">
    <title>Pending Assessment List</title>
    <link href="css/style.css" rel="stylesheet" type="text/css" />
    <link rel="shortcut icon" href="../Img/favicon.ico" />
    <link href="../css/EMRStyle.css" rel="stylesheet" type="text/css" />
    <link href="../css/EMRPatientRecord.css" rel="stylesheet" type="text/css" />
    <link href="../jqueryui/css/cupertino/jquery-ui-1.10.0.custom.css" rel="stylesheet" />
    <script src="../node_modules/jquery/dist/jquery.min.js" type="text/javascript"></script>
    <script src="../node_modules/jquery-ui-dist/jquery-ui.min.js" type="text/javascript"></script>
    <script src="BillsForAssessment.js" type="text/javascript"></script>
</head>
<body style="overflow: hidden;">
    <form id="form1" runat="server">
    <asp:ScriptManager ID="ScriptManager1" runat="server">
    </asp:ScriptManager>
    <asp:UpdatePanel ID="UpdatePanel1" runat="server">
        <ContentTemplate>
            <div>
                <table style="width: 100%">
                    <tr>
                        <td>
                            <input type="text" id="txtFrmDischarge" runat="server" class="" name="txtFrmDischarge"
                                placeholder="From Discharge Date" readonly maxlength="10" style="width: 95px;" />
                </td>
                <td style="text-align:right;">
                    To
                </td>
                <td>
                    <input type="text" id="txtToDischarge" runat="server" class="" name="txtToDischarge"
                                placeholder="To Discharge Date" readonly maxlength="10" style=" width: 95px;" />
                </td>
                <td style="text-align:right;">
                    Diagnosis
                </td>
                <td>
                    <input type="text" id="txtDiagnosis" runat="server" class="input_type_tble7" name="txtDiagnosis"
                                placeholder="Diagnosis" autocomplete="off" style="color:black;  font-size: 12px; text-align: left;
                        width: 92%;" />
                    <input type="hidden" id="hidDiagCode" runat="server" />
                </td>
                <td>
                    <input type="button" id="btnSearchBillsAssessment" runat="server" accesskey="R"
                                value="Search[Alt+R]" class="NewButton" style="font-size: small;" />
                        </td>
                        <td>
                            <input type="checkbox" id="ChkSurgery" runat="server" />
                    <label for="ChkSurgery">
                        Surgeries:</label>
                </td>
                <td style="width: 10%">
                    <label id="lblSurgery" runat="server" style="color: blue;">
                    </label>
                </td>
                <td style="width: 10%;color: black ;"">
                    <input type="checkbox" id="chkRomCat" runat="server" />
                    <label for="chkRomCat">
                        Room Category:</label>
                </td>
                <td style="width: 10%;">
                    <label id="lblRmCategory" runat="server" style="color: blue;">
                    </label>
                </td>
                <td style="width: 10%; color: black ;"">
                    <input type="checkbox" id="chkAdmnReason" runat="server" />
                    <label for="chkAdmnReason">
                        Admission Reason:</label>
                </td>
                <td style="width: 10%;">
                    <label id="lblAdmnRsn" runat="server" style="color: blue;">
                    </label>
                </td>
            </tr>
        </table>
    </div>
            </ContentTemplate>
    </asp:UpdatePanel>
    <asp:UpdatePanel ID="updPanel1" runat="server">
        <ContentTemplate>
          <div id="divItemSelection" class="LGBorder LGShadow" style="padding: 11px;width: 97.5%;margin-top: -36px;overflow: auto;height: 469px;">
                    <asp:GridView runat="server" ID="grdResults" CssClass="CommonTable" AutoGenerateColumns="false"
                        BorderStyle="None" CellSpacing="0" CellPadding="1" AllowPaging="true" GridLines="None"
                        Width="100%"
                        PageSize="17">
                        <AlternatingRowStyle CssClass="even" />
                        <RowStyle CssClass="odd" />
                        <HeaderStyle CssClass="" />
                        <PagerSettings Mode="NumericFirstLast" FirstPageText="First" NextPageText="Next"
                            PreviousPageText="Prev." LastPageText="Last" Position="Bottom" />
                        <PagerStyle CssClass="pgr" />
                        <Columns>
                            <asp:TemplateField HeaderText="Sl#">
                                <ItemTemplate>
                                    <asp:Label ID="lblSlno" runat="server" Text='<%# Convert.ToString(grdResults.PageIndex * grdResults.PageSize + Container.DisplayIndex + 1, System.Globalization.CultureInfo.CurrentCulture) %>'></asp:Label>
                                </ItemTemplate>
                            </asp:TemplateField>
                            <asp:BoundField DataField="PT_NO" HeaderText="Patient ID" HeaderStyle-HorizontalAlign="Left" />
                            <asp:BoundField DataField="IP_NO" HeaderText="IP No" HeaderStyle-HorizontalAlign="Left" />
                            <asp:BoundField DataField="ADMISSIONDATE" HeaderText="Admission Date" DataFormatString="{0:dd/MM/yyyy}"
                                HeaderStyle-HorizontalAlign="Left" ItemStyle-HorizontalAlign="Left" />
                            <asp:BoundField DataField="DISCHARGEDATE" HeaderText="Discharge Date" DataFormatString="{0:dd/MM/yyyy}"
                                HeaderStyle-HorizontalAlign="Left" ItemStyle-HorizontalAlign="Left" />
                            <asp:BoundField DataField="RCC_DESC" HeaderText="Room Category" HeaderStyle-HorizontalAlign="Left" />
                            <asp:BoundField DataField="DMN_NETAMT" HeaderText="Net Amount" HeaderStyle-CssClass="RightAlign"
                                ItemStyle-CssClass="RightAlign" />
                            <asp:BoundField DataField="DMN_SURGERY" HeaderText="Operation Amount" HeaderStyle-CssClass="RightAlign"
                                ItemStyle-CssClass="RightAlign" />
                            <asp:BoundField DataField="OTSUPPLIES" HeaderText="OT Supplies Amount" HeaderStyle-CssClass="RightAlign"
                                ItemStyle-CssClass="RightAlign" />
                            <asp:BoundField DataField="INVESTIGATION" HeaderText="Investigation Amount" HeaderStyle-CssClass="RightAlign"
                                ItemStyle-CssClass="RightAlign" />
                            <asp:BoundField DataField="OTHERAMT" HeaderText="Other Amount" HeaderStyle-CssClass="RightAlign"
                                ItemStyle-CssClass="RightAlign" />
                        </Columns>
                    </asp:GridView>
                </div>
            </ContentTemplate>
    </asp:UpdatePanel>
    </form>
</body>
</html>
