<%@ Page Language="C#" AutoEventWireup="false" Inherits="Inventory_PackingManagementSummary" %>
<%@ Register TagPrefix="uc" TagName="Menu" Src="~/UserControl/Menu.ascx" %>
<%@ Register TagPrefix="uc" TagName="Footer" Src="~/UserControl/Footer.ascx" %>
<!DOCTYPE html>
<html>
<head runat="server">
    <meta charset="utf-8" />
    <title>Packing Management Summary</title>
    <style>
        table.adminlist { width: 100%; border-collapse: collapse; }
        table.adminlist th, table.adminlist td { border: 1px solid #ccc; padding: 3px; }
        tr.row1 { background: #f4f4f4; }
    </style>
</head>
<body>
    <form id="form1" runat="server">
        <uc:Menu ID="menu" runat="server" />
        <h2><asp:Label ID="lt" runat="server" /></h2>
        <div>
            <button id="btnCreateDocument" runat="server"></button>
            <button id="btnSeachDocument" runat="server"></button>
            <button id="btnSearchRequestDocument" runat="server"></button>
            <button id="btnSave" runat="server"></button>
            <button id="btnTemplate" runat="server">Template</button>
            <button id="btnAppove" runat="server"></button>
            <button id="btnCancelDocment" runat="server"></button>
            <button id="btnPrint" runat="server"></button>
            <button id="btnExportToCSV" runat="server"></button>
            <asp:HiddenField ID="hdfDocumentID" runat="server" />
            <asp:HiddenField ID="hdfDocumentShopID" runat="server" />
        </div>
        <h3><asp:Label ID="lbDocumentName" runat="server" /></h3>
        <p>
            <asp:Label ID="lb8" runat="server" /> <asp:DropDownList ID="ddlDocumentStatus" runat="server" />
            <button id="btnSearchBatch" runat="server"></button>
        </p>
        <p>
            <asp:Label ID="lb3" runat="server" />
            <asp:DropDownList ID="RdoDocs_DdlDay" runat="server" /><asp:DropDownList ID="RdoDocs_DdlMonth" runat="server" /><asp:DropDownList ID="RdoDocs_DdlYear" runat="server" />
            <asp:Label ID="lb4" runat="server" />
            <asp:DropDownList ID="RdoDues_DdlDay" runat="server" /><asp:DropDownList ID="RdoDues_DdlMonth" runat="server" /><asp:DropDownList ID="RdoDues_DdlYear" runat="server" />
        </p>
        <h3><asp:Label ID="lb6" runat="server" /></h3>
        <table class="adminlist" cellspacing="1">
            <thead>
                <tr>
                    <th style="width: 5%;">#</th>
                    <th style="width: 5%;"><span id="chk1" runat="server"></span></th>
                    <th><asp:Label ID="lh1" runat="server" /></th>
                    <th><asp:Label ID="lh2" runat="server" /></th>
                    <th><asp:Label ID="lh3" runat="server" /></th>
                    <th><asp:Label ID="lh4" runat="server" /></th>
                    <th><asp:Label ID="lh5" runat="server" /></th>
                    <th></th>
                </tr>
            </thead>
            <tbody><asp:Label ID="TRRequestDocument" runat="server" /></tbody>
        </table>
        <p>
            <button id="btnShowReport" runat="server"></button>
            <button id="btnShowReportSummaryPrefinish" runat="server"></button>
            <button id="btnPrintSummaryByPrefinish" runat="server"></button>
            <asp:Label ID="resultRecord" runat="server" />
        </p>
        <h3><asp:Label ID="lb7" runat="server" /></h3>
        <%-- column titles that the summary tables copy --%>
        <div style="display: none;">
            <asp:Label ID="lh6" runat="server" /><asp:Label ID="lh7" runat="server" /><asp:Label ID="lh8" runat="server" />
            <asp:Label ID="lh9" runat="server" /><asp:Label ID="lh10" runat="server" /><asp:Label ID="lh11" runat="server" />
        </div>
        <p><asp:Label ID="lM1" runat="server" /> <asp:Label ID="lM2" runat="server" /></p>
        <asp:Label ID="TRMatrixData" runat="server" />
        <asp:Label ID="msgResponse" runat="server" />
        <uc:Footer ID="Footer1" runat="server" />
    </form>
    <script>
        document.addEventListener('click', function (e) {
            if (e.target.id !== 'chks_11') return;
            var boxes = document.getElementsByClassName('chks_12');
            for (var i = 0; i < boxes.length; i++) boxes[i].checked = e.target.checked;
        });
    </script>
</body>
</html>
