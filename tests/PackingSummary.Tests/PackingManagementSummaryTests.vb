Imports System.Text.RegularExpressions
Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

' Jobs of the packing management summary page, on the data of tests/testdata.sql.
Public Class PackingManagementSummaryTests

    ''' <summary>
    ''' FromYesterday sets the documents-from day, month and year fields to yesterday, so searches
    ''' start one day back.
    ''' </summary>
    Shared ReadOnly Yesterday As Date = Date.Today.AddDays(-1)
    Shared ReadOnly FromYesterday() As String = {"RdoDocs_DdlDay=" & Yesterday.Day, "RdoDocs_DdlMonth=" & Yesterday.Month, "RdoDocs_DdlYear=" & Yesterday.Year}

    Shared Function Search(ParamArray fields() As String) As String
        ' Loads the page afresh and posts its HTML back with btnSearchBatch plus any name=value
        ' fields given.
        Return PostBack(GetText(PageUrl), "btnSearchBatch", fields)
    End Function

    Shared Function Summary(button As String, ParamArray chk() As String) As String
        ' Runs a default search first, then posts the given button on its result with one chk
        ' field per batch key such as "1-1".
        Return PostBack(Search(), button, chk.Select(Function(c) "chk=" & c).ToArray())
    End Function

    Shared Sub AssertInOrder(html As String, ParamArray texts() As String)
        Dim position As Integer = 0
        For Each text As String In texts
            ' Each text is searched from just past the previous match using ordinal comparison, so
            ' the texts must appear in the given order without overlapping.
            Dim found As Integer = html.IndexOf(text, position, StringComparison.Ordinal)
            Assert.True(found >= 0, "missing or out of order: " & text)
            position = found + text.Length
        Next
    End Sub

    ' The URL of the window that the answer's script opens (JavaScriptStringEncode wrote its & as \u0026).
    Shared Function OpenedUrl(html As String) As String
        ' Takes the first window.open argument up to its closing quote.
        Return Regex.Unescape(Regex.Match(html, "window\.open\('([^']*)'").Groups(1).Value)
    End Function

    <Fact>
    Sub OpenPage_ShowsTextsDefaultDatesAndPauseStatus()
        Dim html As String = GetText(PageUrl)
        Assert.Contains(">Show summary</button>", html)
        Assert.Contains("<span id=""lb3"">From</span>", html)
        Dim lastMonth As Date = Date.Today.AddMonths(-1)
        ' The expected defaults are documents from day 1 of last month, a due date of today, and
        ' status 3, which is Pause.
        Assert.Equal({"1", lastMonth.Month.ToString(), lastMonth.Year.ToString(), Date.Today.Day.ToString(), Date.Today.Month.ToString(), Date.Today.Year.ToString(), "3"},
                     {"RdoDocs_DdlDay", "RdoDocs_DdlMonth", "RdoDocs_DdlYear", "RdoDues_DdlDay", "RdoDues_DdlMonth", "RdoDues_DdlYear", "ddlDocumentStatus"}.Select(Function(l) Selected(html, l)))
        Assert.Contains(">Pause</option>", html)
    End Sub

    <Fact>
    Sub OpenPage_LangIDOneGivesThaiTexts()
        ' Swapping the LangID in PageUrl makes the page read Thai texts for its buttons, statuses
        ' and months.
        Dim html As String = GetText(PageUrl.Replace("LangID=2", "LangID=1"))
        Assert.Contains(">แสดงสรุป</button>", html)
        Assert.Contains(">พักไว้</option>", html)
        Assert.Contains(">ธันวาคม</option>", html)
        Assert.DoesNotContain("Show summary", html)
    End Sub

    <Fact>
    Sub OpenPage_PrefinishButtonsFollowTheSetting()
        ' The setting is restored in Finally so later tests, which the assembly attribute runs one
        ' at a time, see it on again; the last assert checks that the button is back.
        Try
            Sql("UPDATE ProgramSetting SET HasPrefinishFeature = 0")
            Dim html As String = GetText(PageUrl)
            Assert.DoesNotContain("id=""btnShowReportSummaryPrefinish""", html)
            Assert.DoesNotContain("id=""btnPrintSummaryByPrefinish""", html)
        Finally
            Sql("UPDATE ProgramSetting SET HasPrefinishFeature = 1")
        End Try
        Assert.Contains("id=""btnPrintSummaryByPrefinish""", GetText(PageUrl))
    End Sub

    <Fact>
    Sub SearchBatch_ListsPausedBatchesOfTheTypeAndInventory()
        Dim html As String = Search()
        ' The expected order is key, number, date, status, then note; batch 2-1 shows - in the
        ' cell where batch 1-1 shows tomorrow's date.
        AssertInOrder(html, "value=""1-1""", "PK-001", Date.Today.AddDays(-3).ToString("dd/MM/yyyy"), "Pause", Date.Today.AddDays(1).ToString("dd/MM/yyyy"), "first",
                      "value=""2-1""", "PK-002", ">-</td>", "second", "</tbody>")
        ' None of these batch numbers may show under the default filters.
        For Each other As String In {"PK-003", "PK-001B", "OT-004", "IN-005", "OLD-006", "NEW-007"}
            Assert.DoesNotContain(other, html)
        Next
        ' The note's markup must come out HTML-encoded.
        Assert.Contains("<td>first &lt;b&gt;fragile&lt;/b&gt;</td>", html)
    End Sub

    <Fact>
    Sub SearchBatch_AllStatusesWithinTheChosenDates()
        Dim html As String = Search(FromYesterday.Concat({"ddlDocumentStatus=-1"}).ToArray())
        AssertInOrder(html, "PK-001B", "Void", "PK-003", "Approve")
        ' "PK-001<" includes the < so the check does not trip on PK-001B.
        For Each other As String In {"PK-001<", "PK-002", "NEW-007", "IN-005"}
            Assert.DoesNotContain(other, html)
        Next
    End Sub

    <Fact>
    Sub SearchAndSummaries_TakeADayPastTheMonthsEndAsItsLastDay()
        ' Day 31 of February last year is checked through the search and both summaries.
        Dim fromFebruary31() As String = {"RdoDocs_DdlDay=31", "RdoDocs_DdlMonth=2", "RdoDocs_DdlYear=" & (Date.Today.Year - 1)}
        Dim html As String = Search(fromFebruary31)
        Assert.Contains("OLD-006", html)
        Assert.Contains("PK-001", html)
        Assert.Contains("M001", PostBack(html, "btnShowReport", fromFebruary31.Append("chk=1-1").ToArray()))
        Assert.Contains("M002", PostBack(html, "btnShowReportSummaryPrefinish", fromFebruary31.Append("chk=1-1").ToArray()))
    End Sub

    <Fact>
    Sub ShowSummary_SumsEachMaterialUnderGroupAndDeptRows()
        Dim html As String = Summary("btnShowReport", "1-1", "2-1")
        ' The checked batches stay checked after the summary postback.
        Assert.Contains("value=""1-1"" checked=""checked""", html)
        ' Group, dept and material rows appear in the module's sort order; 1,234.50 shows the
        ' thousands separator and two decimals.
        AssertInOrder(html, "<th", "Code", "Material", "Amount", "Unit", "Group : Dry goods", "Dept : Rice", "M001", "Jasmine rice", "1,234.50", "Bag", "P002", "10.00",
                      "Dept : Flour", "M002", "3.00", "Group : Fresh", "Dept : Meat", "M003", "2.50", "P001", "4.00", "</table>")
    End Sub

    <Fact>
    Sub ShowSummary_FormatsByTheDecimalsSettingAndSkipsMalformedChk()
        Try
            Sql("UPDATE ProgramSetting SET QtyDecimal = 3")
            ' "x-2" and "2" are malformed keys, so only 1-1 is summed; M002 must therefore be
            ' absent, and amounts show three decimals.
            Dim html As String = Summary("btnShowReport", "1-1", "x-2", "2")
            AssertInOrder(html, "M001", "1,230.000", "M003", "2.500")
            Assert.DoesNotContain("M002", html)
        Finally
            Sql("UPDATE ProgramSetting SET QtyDecimal = 2")
        End Try
    End Sub

    <Fact>
    Sub PrefinishSummary_MultipliesByTheRecipesAndSumsEachRawMaterial()
        Dim html As String = Summary("btnShowReportSummaryPrefinish", "1-1", "2-1")
        ' The page numbers the rows 1., 2., 3.
        AssertInOrder(html, "1.", "M001", "Jasmine rice", "1.50", "Bag", "2.", "M002", "2.00", "3.", "M003", "4.00", "Kg", "</table>")
        ' Prefinish material P001 must not appear from the TRMatrixData table onward, only the raw
        ' materials of its recipe.
        Assert.DoesNotContain("P001", html.Substring(html.IndexOf("TRMatrixData")))
    End Sub

    <Fact>
    Sub PrefinishSummary_ShowsTheModuleMessageWhenItFails()
        Try
            ' Renaming the table makes the query fail, and MySQL's message must reach the page.
            Sql("RENAME TABLE PrefinishRecipe TO PrefinishRecipeAway")
            Assert.Contains("PrefinishRecipe' doesn't exist", Summary("btnShowReportSummaryPrefinish", "1-1"))
        Finally
            Sql("RENAME TABLE PrefinishRecipeAway TO PrefinishRecipe")
        End Try
    End Sub

    <Fact>
    Sub Print_OpensAPrintablePageOfTheSummary()
        Dim url As String = OpenedUrl(Summary("btnPrint", "1-1", "2-1"))
        ' The comma between keys is URL-encoded as %2c.
        Assert.StartsWith("Report/CRReportSummaryPrepareDocumentFormMaterials.aspx?exAction=1&chk=1-1%2c2-1&", url)
        AssertInOrder(GetText(url), "window.print()", "Code", "Material", "Amount", "Unit", "Group : Dry goods", "Dept : Rice", "M001", "Jasmine rice", "1,234.50", "Bag",
                      "P002", "Dept : Flour", "M002", "Group : Fresh", "Dept : Meat", "M003", "P001", "4.00", "Box")
    End Sub

    <Fact>
    Sub ExportToCSV_DownloadsTheSummaryRows()
        Dim url As String = OpenedUrl(Summary("btnExportToCSV", "1-1", "2-1"))
        Assert.StartsWith("Report/CRReportSummaryPrepareDocumentFormMaterials.aspx?exAction=2&chk=1-1%2c2-1&", url)
        Dim response As Net.Http.HttpResponseMessage = Client.GetAsync(url).Result
        Assert.Equal("text/csv", response.Content.Headers.ContentType.MediaType)
        Assert.Equal("attachment", response.Content.Headers.ContentDisposition.DispositionType)
        ' The BOM and the trailing line break are trimmed before splitting, and the expected lines
        ' carry no group or dept rows.
        Assert.Equal({"""Code"",""Material"",""Amount"",""Unit""", """M001"",""Jasmine rice"",""1,234.50"",""Bag""", """P002"",""Fried rice kit"",""10.00"",""Set""",
                      """M002"",""Wheat flour"",""3.00"",""Sack""", """M003"",""Pork"",""2.50"",""Kg""", """P001"",""Pork dumpling"",""4.00"",""Box"""},
                     response.Content.ReadAsStringAsync().Result.Trim(ChrW(&HFEFF), ChrW(13), ChrW(10)).Split(vbCrLf))
    End Sub

    <Fact>
    Sub PrintPrefinish_OpensAPrintablePageOfThePrefinishSummary()
        Dim url As String = OpenedUrl(Summary("btnPrintSummaryByPrefinish", "1-1", "2-1"))
        Assert.StartsWith("Report/CRReportSummaryPrepareDocumentFormMaterials.aspx?exAction=3&chk=1-1%2c2-1&", url)
        ' The prefinish print page carries the prefinish title.
        AssertInOrder(GetText(url), "window.print()", "Raw materials by prefinish recipes", "M001", "1.50", "M002", "2.00", "M003", "4.00", "</table>")
    End Sub

    <Fact>
    Sub PrintAndExport_OpenNothingWithoutACheckedBatch()
        Dim html As String = Search()
        ' Without a chk field, neither button may open a window.
        Assert.DoesNotContain("window.open", PostBack(html, "btnPrint"))
        Assert.DoesNotContain("window.open", PostBack(html, "btnExportToCSV"))
    End Sub

End Class
