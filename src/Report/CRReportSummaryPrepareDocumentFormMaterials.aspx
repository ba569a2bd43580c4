<%@ Page Language="C#" AutoEventWireup="false" Inherits="Report_CRReportSummaryPrepareDocumentFormMaterials" %>
<!DOCTYPE html>
<html>
<head>
    <meta charset="utf-8" />
    <title>Packing Management Summary</title>
    <style>
        table { width: 100%; border-collapse: collapse; }
        th, td { border: 1px solid #999; padding: 3px; }
    </style>
</head>
<body onload="window.print();">
    <asp:Literal ID="ltReport" runat="server" />
</body>
</html>
