Imports System.Globalization
Imports System.Text
Imports System.Web.UI.WebControls
Imports ClsWebInventory
Imports POSInventoryPOROModule
Imports POSMySQL.POSControl
Imports pRoMiSeLanguage

' Stand-in for the Crystal Reports report that the packing summary page opens: Crystal Reports is not to be
' had here, so this page gives the same figures as plain HTML to print (exAction=1 the material summary,
' exAction=3 the prefinish summary) or as a CSV file (exAction=2), for the batches in chk.
Public Class Report_CRReportSummaryPrepareDocumentFormMaterials
    Inherits System.Web.UI.Page

    Protected WithEvents ltReport As Literal

    ''' <summary>
    ''' formatObject is filled by FormatParam in Page_Load before MaterialRow formats any amount;
    ''' InvC keeps the comma and point separators fixed whatever the server culture, e.g. 1234.5 at
    ''' two decimals shows as 1,234.50.
    ''' </summary>
    Dim objDB As New CDBUtil
    Dim formatObject As New FormatClass
    Dim InvC As CultureInfo = CultureInfo.InvariantCulture

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' LangID and StaffID fall back to 2 when missing or not numeric.
        Dim langID As Integer = 2
        Dim staffID As Integer = 2
        If IsNumeric(Request.QueryString("LangID")) Then langID = CInt(Request.QueryString("LangID"))
        If IsNumeric(Request.QueryString("StaffID")) Then staffID = CInt(Request.QueryString("StaffID"))

        Dim selectBatchID As New List(Of Integer)
        Dim selectBatchShopID As New List(Of Integer)
        ' A chk of "1-1,2-1" gives IDs {1, 2} and shop IDs {1, 1}; a piece such as "x-2" or "2" is
        ' skipped whole so the two lists stay aligned, and & "" turns a missing chk into one empty
        ' piece that is skipped too.
        For Each selectBatchStr As String In Split(Request.QueryString("chk") & "", ",")
            Dim KeyID() As String = Split(selectBatchStr, "-")
            If KeyID.Length >= 2 AndAlso IsNumeric(KeyID(0)) AndAlso IsNumeric(KeyID(1)) Then
                selectBatchID.Add(CInt(KeyID(0)))
                selectBatchShopID.Add(CInt(KeyID(1)))
            End If
        Next

        Dim LangPath As String = Request.PhysicalApplicationPath & "\Resources\Language02.xml"
        Dim ListLangData As List(Of Language_Data) = pRoMiSeLanguage.pRoMiSeLanguage.ListLangInfo(10006, 3, -1, langID, LangPath)
        ' Texts 5, 6, 8 and 7 of section 3 give the Code, Material, Amount and Unit headings in
        ' MaterialRow's cell order; a section with fewer texts throws here.
        Dim columnTitles() As String = {ListLangData(5).Lang, ListLangData(6).Lang, ListLangData(8).Lang, ListLangData(7).Lang}
        Dim reportTitle As String
        ' The prefinish title goes through GetLangText, so a missing text gives an empty title;
        ' the other title indexes the list directly and throws when text 9 is missing.
        If Request.QueryString("exAction") = "3" Then
            reportTitle = InventoryUtil.GetLangText(pRoMiSeLanguage.pRoMiSeLanguage.ListLangInfo(10006, 1, -1, langID, LangPath), 14, "")
        Else
            reportTitle = pRoMiSeLanguage.pRoMiSeLanguage.ListLangInfo(10006, 2, -1, langID, LangPath)(9).Lang
        End If

        ' Rows of the report: code, name, amount, unit for a material; a single cell for a group or dept row.
        Dim reportRows As New List(Of String())
        Dim resultText As String = ""
        Dim isSuccess As Boolean
        ' Opened before the Try so that Finally closes it however the module calls end; the module
        ' methods catch their own errors and report them through isSuccess and resultText.
        Dim objCnn As MySql.Data.MySqlClient.MySqlConnection = objDB.EstablishConnection()
        Try
            Dim objInv As New POSInventoryPOROModule.POSInventoryPOROModule(objDB, objCnn, staffID, CInt(Request.QueryString("InvenID")), langID)
            Dim xUtilsFunc As New UtilityFunction
            xUtilsFunc.FormatParam(formatObject, langID, objCnn)
            If Request.QueryString("exAction") = "3" Then
                Dim objSummaryPrefinishStandard As New List(Of PrefinishStandardMaterial_Data)
                ' The arguments False, True, False give one row per raw material, ordered by code,
                ' with zero totals left out.
                isSuccess = objInv.PrefinishDocument_StandardMaterialFromMultipleDocumentBatch(selectBatchID.ToArray(), selectBatchShopID.ToArray(), False, True, False, objSummaryPrefinishStandard, resultText)
                For Each standardData As PrefinishStandardMaterial_Data In objSummaryPrefinishStandard
                    reportRows.Add(MaterialRow(standardData.MaterialData, standardData.StandardDisplayAmount))
                Next
            Else
                Dim objSummaryMaterialReport As New List(Of SummaryMaterialInDocumentMatrixForm_Data)
                isSuccess = objInv.SummaryMaterialReport_PrepareFromSelectRequestPrepareBatchReportMatrixForm(selectBatchID.ToArray(), selectBatchShopID.ToArray(), New List(Of ListInventory_Data), objSummaryMaterialReport, resultText)
                ' Starting at 0 makes the first material emit both header rows unless its group or
                ' dept ID is 0; after that, a header row is added only when an ID changes, e.g.
                ' (G1,D1), (G1,D2) gives Group G1, Dept D1, material, Dept D2, material.
                Dim PreMatGroup As Integer = 0
                Dim PreMatDept As Integer = 0
                For Each summaryData As SummaryMaterialInDocumentMatrixForm_Data In objSummaryMaterialReport
                    If PreMatGroup <> summaryData.MaterialGroupID Then reportRows.Add({"Group : " & summaryData.MaterialGroupName})
                    If PreMatDept <> summaryData.MaterialDeptID Then reportRows.Add({"Dept : " & summaryData.MaterialDeptName})
                    reportRows.Add(MaterialRow(summaryData.MaterialDisplayData.MaterialData, summaryData.MaterialDisplayData.TotalDisplayAmount))
                    PreMatGroup = summaryData.MaterialGroupID
                    PreMatDept = summaryData.MaterialDeptID
                Next
            End If
        Finally
            objCnn.Close()
        End Try

        ' Only rows with more than one cell are written, so group and dept header rows are left
        ' out; Response.End stops the page here, so the HTML below is never built.
        If Request.QueryString("exAction") = "2" Then
            Dim csv As New StringBuilder
            csv.Append(CsvLine(columnTitles) & vbCrLf)
            For Each reportRow As String() In reportRows.Where(Function(r) r.Length > 1)
                csv.Append(CsvLine(reportRow) & vbCrLf)
            Next
            Response.Clear()
            Response.ContentType = "text/csv"
            Response.ContentEncoding = Encoding.UTF8
            Response.AddHeader("Content-Disposition", "attachment; filename=PackingManagementSummary.csv")
            ' The UTF-8 preamble goes first so the file is marked as UTF-8 for the Thai texts.
            Response.BinaryWrite(Encoding.UTF8.GetPreamble())
            Response.Write(csv.ToString())
            Response.End()
        End If

        Dim sb As New StringBuilder
        sb.Append("<h2>" & reportTitle & "</h2>")
        ' On failure the module's message sits above the table, which is still drawn with whatever
        ' rows were gathered.
        If Not isSuccess Then
            sb.Append("<p>" & resultText & "</p>")
        End If
        sb.Append("<table><thead><tr><th>" & String.Join("</th><th>", columnTitles) & "</th></tr></thead><tbody>")
        For Each reportRow As String() In reportRows
            If reportRow.Length = 1 Then
                sb.Append("<tr><td colspan=""4""><b>" & reportRow(0) & "</b></td></tr>")
            Else
                sb.Append("<tr><td>" & String.Join("</td><td>", reportRow) & "</td></tr>")
            End If
        Next
        sb.Append("</tbody></table>")
        ltReport.Text = sb.ToString
    End Sub

    Function MaterialRow(ByVal materialData As Material_Data, ByVal amount As Decimal) As String()
        Return {materialData.MaterialCode, materialData.MaterialName, amount.ToString(formatObject.MaterialQtyFormat, InvC), materialData.UnitLargeName}
    End Function

    ''' <summary>
    ''' Every value is quoted and its quotes doubled, e.g. 12" pipe becomes "12"" pipe".
    ''' </summary>
    Shared Function CsvLine(ByVal values() As String) As String
        Return String.Join(",", values.Select(Function(v) """" & v.Replace("""", """""") & """"))
    End Function

End Class
