Imports System.Web
Imports System.Web.UI.WebControls
Imports MySql.Data
Imports System.Globalization
Imports System.Text
Imports ClsWebInventory
Imports POSInventoryPOROModule
Imports POSMySQL.POSControl
Imports System.Text.RegularExpressions
Imports pRoMiSeLanguage

Partial Class Inventory_PackingManagementSummary
    Inherits System.Web.UI.Page

#Region "Ennumerator"

    Public Enum FocusControl
        Initail = -1
        Code = 0
        Amount = 1
        Price = 2
        Unit = 3
        Discount = 4
        isDiscount = 5
        VAT = 6
    End Enum

#End Region

    ''' <summary>
    ''' objDB supplies the connection helper; objCnn is replaced by EstablishConnection at the start
    ''' of Page_Load and closed in Page_Unload, so each request opens and closes its own connection.
    ''' </summary>
    Dim objDB As New CDBUtil
    Dim objCnn As New MySql.Data.MySqlClient.MySqlConnection
    Dim xUtilsFunc As New UtilityFunction
    Dim formatObject As New FormatClass
    Dim Zero As Decimal = 0.0

    ''' <summary>
    ''' Replaced with a fresh instance on every load and filled only by LoadNewDocument, so nothing
    ''' in it survives between postbacks.
    ''' </summary>
    Dim docData As New RequestAndPrepareBatch_Data
    ''' <summary>
    ''' Built in Page_Load from staffID, InvId and langID after the query string is read. Every
    ''' method that calls objInv (permission checks, searches, summaries) depends on Page_Load
    ''' having run first.
    ''' </summary>
    Dim objInv As POSInventoryPOROModule.POSInventoryPOROModule
    ''' <summary>
    ''' Dates and quantities are formatted with the invariant culture, so the output uses "." as the
    ''' decimal point and fixed digits whatever the server culture is.
    ''' </summary>
    Dim InvC As CultureInfo = CultureInfo.InvariantCulture

    ''' <summary>
    ''' Default only; Page_Load always overwrites it with CInt of the InvenID query value, and that
    ''' value scopes both objInv and the batch search.
    ''' </summary>
    Dim InvId As Integer = 1
    Dim toInvID As Integer = 0
    ''' <summary>
    ''' The defaults for langID, staffID and staffRoleID stay in force whenever the matching query
    ''' value is missing or not numeric.
    ''' </summary>
    Dim langID As Integer = 2
    Dim staffID As Integer = 2
    Dim staffRoleID As Integer = 2
    Dim ListLangData As New List(Of Language_Data)
    ''' <summary>
    ''' Extra query parameters appended to the report URLs opened by the print and export buttons.
    ''' The value starts with "&amp;" because it always follows other parameters.
    ''' </summary>
    Dim pms_url As String = ""

    ''' <summary>
    ''' Confirmation texts filled from language group 5 in SetLanguage and placed into the
    ''' client-side confirm prompts by DisableButton. They stay empty if SetLanguage fails before
    ''' reaching them.
    ''' </summary>
    Dim msgSave As String = ""
    Dim msgApprove As String = ""
    Dim msgCancel As String = ""
    Dim msgDelete As String = ""
    ''' <summary>
    ''' Document type passed to every batch search. The query string can replace the defaults of 3
    ''' for DocumentTypeID and 17 for RequestDocumentTypeID.
    ''' </summary>
    Dim DocumentTypeID As Integer = 3
    Dim RequestDocumentTypeID As Integer = 17
    ''' <summary>
    ''' Set to 0 when InvenID is 1 and to 1 for any other value, then forwarded to the report pages
    ''' through pms_url.
    ''' </summary>
    Dim headHQOrBranch As Integer = 0
    Dim checkConHQ As Boolean = True

    Dim IPServer As String = "", DBName As String = ""
    Dim p1 As String
    Dim p2 As String
    Dim p3 As String
    Dim p4 As String

    ''' <summary>
    ''' Runs on every request in a fixed order: open the connection, read the query values, build
    ''' pms_url, resolve InvId and create objInv, load the captions, load number formats, and on the
    ''' first request only fill the date and status dropdowns. Later handlers rely on all of these
    ''' being ready.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        objCnn = objDB.EstablishConnection()
        ' A value is taken only when it is present and numeric. For example, LangID=abc leaves
        ' langID at 2.
        If Not Request.QueryString("LangID") Is Nothing And IsNumeric(Request.QueryString("LangID")) = True Then
            langID = CInt(Request.QueryString("LangID"))
        End If
        If Not Request.QueryString("StaffID") Is Nothing And IsNumeric(Request.QueryString("StaffID")) = True Then
            staffID = CInt(Request.QueryString("StaffID"))
        End If
        If Not Request.QueryString("StaffRoleID") Is Nothing And IsNumeric(Request.QueryString("StaffRoleID")) = True Then
            staffRoleID = CInt(Request.QueryString("StaffRoleID"))
        End If
        If Not Request.QueryString("DocumentTypeID") Is Nothing And IsNumeric(Request.QueryString("DocumentTypeID")) = True Then
            DocumentTypeID = CInt(Request.QueryString("DocumentTypeID"))
        End If
        If Not Request.QueryString("RequestDocumentTypeID") Is Nothing And IsNumeric(Request.QueryString("RequestDocumentTypeID")) Then
            RequestDocumentTypeID = CInt(Request.QueryString("RequestDocumentTypeID"))
        End If

        ' Built from the values after their defaults are applied, so the report page receives the
        ' same settings even when the caller left some of them out. InvenID is forwarded
        ' URL-encoded as it arrived.
        pms_url = "&LangID=" & langID & "&StaffID=" & staffID & "&StaffRoleID=" & staffRoleID & "&DocumentTypeID=" & DocumentTypeID & "&RequestDocumentTypeID=" & RequestDocumentTypeID & "&InvenID=" & HttpUtility.UrlEncode(Request.QueryString("InvenID"))

        Dim StaffCurrentShop As String = ""
        Dim listShopCanAccess As New List(Of Shop_Data)
        Shops.InventoryDefault(objDB, objCnn, staffRoleID, listShopCanAccess, StaffCurrentShop)
        If Request.QueryString("InvenID") = 1 Then
            headHQOrBranch = 0
        Else
            headHQOrBranch = 1
        End If
        InvId = CInt(Request.QueryString("InvenID"))
        pms_url = pms_url & "&headHQOrBranch=" & headHQOrBranch
        docData = New RequestAndPrepareBatch_Data
        ' The staff permissions and the prefinish feature flag read later all come from this
        ' instance, which is bound to the staff, inventory and language read above.
        objInv = New POSInventoryPOROModule.POSInventoryPOROModule(objDB, objCnn, staffID, InvId, langID)

        ' SetLanguage must run before any table is built, because the report headers read lh6–lh9
        ' .Text and DisableButton reads the confirmation messages.
        SetLanguage()

        ' Fills formatObject, whose MaterialQtyFormat is used for every quantity shown in the
        ' summaries.
        xUtilsFunc.FormatParam(formatObject, langID, objCnn)

        ' Only on the first request; postbacks keep the user's dropdown choices instead of
        ' resetting them.
        If (Not Page.IsPostBack) Then
            Dim TmpNow1 As Date = Now
            ' The document range defaults to day 1 of the previous month through today. In
            ' January, AddMonths(-1) gives December, so the start year is taken from TmpDate1 and
            ' is one less than the end year.
            Dim TmpDate1 As Date = Now.AddMonths(-1)
            ' Each list is filled before its SelectedValue is set, because ASP.NET rejects a
            ' SelectedValue that does not match an existing item.
            ShowYear(0)
            Me.RdoDocs_DdlYear.SelectedValue = TmpDate1.Year
            ShowDueYear()
            Me.RdoDues_DdlYear.SelectedValue = TmpNow1.Year
            ShowMonth(0)
            Me.RdoDocs_DdlMonth.SelectedValue = TmpDate1.Month
            ShowDueMonth()
            Me.RdoDues_DdlMonth.SelectedValue = TmpNow1.Month
            ShowDay(0)
            Me.RdoDocs_DdlDay.SelectedValue = 1
            ShowDueDay()
            Me.RdoDues_DdlDay.SelectedValue = TmpNow1.Day

            ShowDocumentStatus()

            ' The two prefinish buttons are shown only when objInv reports the prefinish feature
            ' for this document.
            btnShowReportSummaryPrefinish.Visible = objInv.DocumentHasPreFinishFeature
            btnPrintSummaryByPrefinish.Visible = objInv.DocumentHasPreFinishFeature
        End If
    End Sub

    ''' <summary>
    ''' Loads captions from Resources\Language02.xml for screen 10006 in four groups (1 buttons, 2
    ''' labels, 3 column headers, 5 messages) and indexes each list by fixed positions. ListLangData
    ''' is overwritten for each group, so only group 5 remains afterwards. Any exception stops the
    ''' remaining assignments without notice, and those controls and messages keep their earlier
    ''' values.
    ''' </summary>
    Sub SetLanguage()
        Try
            Dim LangFileName As String = "Language02.xml"
            Dim LangPath As String = Request.PhysicalApplicationPath
            LangPath += "\Resources\"
            LangPath += LangFileName
            ListLangData = pRoMiSeLanguage.pRoMiSeLanguage.ListLangInfo(10006, 1, -1, langID, LangPath)
            btnCreateDocument.InnerText = ListLangData(0).Lang
            btnSeachDocument.InnerText = ListLangData(1).Lang
            btnSave.InnerText = ListLangData(2).Lang
            btnAppove.InnerText = ListLangData(3).Lang
            btnCancelDocment.InnerText = ListLangData(4).Lang
            btnPrint.InnerText = ListLangData(5).Lang
            btnSearchRequestDocument.InnerText = ListLangData(6).Lang
            ' btnSearchBatch shares entry 1 with btnSeachDocument, and later lt shares entry 9
            ' with lb7.
            btnSearchBatch.InnerText = ListLangData(1).Lang
            btnExportToCSV.InnerText = ListLangData(11).Lang
            btnShowReport.InnerText = ListLangData(12).Lang
            p1 = ListLangData(8).Lang
            p2 = ListLangData(9).Lang
            p3 = ListLangData(10).Lang
            p4 = ListLangData(11).Lang

            ' Entries 14 and 15 are read through InventoryUtil.GetLangText, which also receives a
            ' built-in Thai text, instead of by direct indexing like the entries above.
            btnShowReportSummaryPrefinish.InnerHtml = InventoryUtil.GetLangText(ListLangData, 14, "สรุปการใช้วัตถุดิบตามสูตรของวัตถุดิบ Prefinish")
            btnPrintSummaryByPrefinish.InnerHtml = InventoryUtil.GetLangText(ListLangData, 15, "พิมพ์การใช้วัตถุดิบตามสูตรของวัตถุดิบ Prefinish")

            ListLangData = pRoMiSeLanguage.pRoMiSeLanguage.ListLangInfo(10006, 2, -1, langID, LangPath)
            lb3.Text = ListLangData(11).Lang
            lb4.Text = ListLangData(12).Lang
            lb6.Text = ListLangData(7).Lang
            lb7.Text = ListLangData(9).Lang
            lb8.Text = ListLangData(8).Lang
            lt.Text = ListLangData(9).Lang
            lbDocumentName.Text = ListLangData(10).Lang

            ' Entries 5–8 of this group (lh6–lh9) also become the column headers of both summary
            ' tables built later.
            ListLangData = pRoMiSeLanguage.pRoMiSeLanguage.ListLangInfo(10006, 3, -1, langID, LangPath)
            lh1.Text = ListLangData(0).Lang
            lh2.Text = ListLangData(1).Lang
            lh3.Text = ListLangData(11).Lang
            lh4.Text = ListLangData(3).Lang
            lh5.Text = ListLangData(4).Lang

            lh6.Text = ListLangData(5).Lang
            lh7.Text = ListLangData(6).Lang
            lh8.Text = ListLangData(7).Lang
            lh9.Text = ListLangData(8).Lang
            lh10.Text = ListLangData(9).Lang
            lh11.Text = ListLangData(10).Lang

            ListLangData = pRoMiSeLanguage.pRoMiSeLanguage.ListLangInfo(10006, 5, -1, langID, LangPath)
            msgSave = ListLangData(0).Lang
            msgApprove = ListLangData(1).Lang
            msgCancel = ListLangData(2).Lang
            msgDelete = ListLangData(3).Lang
            lM1.Text = ListLangData(4).Lang
            lM2.Text = ListLangData(5).Lang

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' With selYear 0 the document-date year list gets every year from Shops.DropDownListDate.Year.
    ''' Any other value adds only the matching year. If no year matches, the list stays empty.
    ''' </summary>
    Sub ShowYear(ByVal selYear As Integer)
        Me.RdoDocs_DdlYear.Items.Clear()
        Dim listYear As List(Of DropDownListDate_Data) = Shops.DropDownListDate.Year(langID, 3)
        If listYear.Count > 0 Then

            If selYear = 0 Then
                For i As Integer = 0 To listYear.Count - 1
                    Dim Item As New ListItem
                    Item.Text = listYear.Item(i).Text
                    Item.Value = listYear.Item(i).Value
                    Me.RdoDocs_DdlYear.Items.Add(Item)
                Next
            Else
                For i As Integer = 0 To listYear.Count - 1
                    If selYear = listYear.Item(i).Value Then
                        Dim Item As New ListItem
                        Item.Text = listYear.Item(i).Text
                        Item.Value = listYear.Item(i).Value
                        Me.RdoDocs_DdlYear.Items.Add(Item)
                        Exit For
                    End If
                Next
            End If


        End If
    End Sub

    ''' <summary>
    ''' Always lists every year, so the due-date year can be any year offered, independent of the
    ''' document-date list.
    ''' </summary>
    Sub ShowDueYear()
        Me.RdoDues_DdlYear.Items.Clear()
        Dim listYear As List(Of DropDownListDate_Data) = Shops.DropDownListDate.Year(langID, 3)
        If listYear.Count > 0 Then
            For i As Integer = 0 To listYear.Count - 1
                Dim Item As New ListItem
                Item.Text = listYear.Item(i).Text
                Item.Value = listYear.Item(i).Value
                Me.RdoDues_DdlYear.Items.Add(Item)
            Next
        End If

    End Sub

    ''' <summary>
    ''' Same pattern as ShowYear: 0 lists all months, and another value keeps only the one matching
    ''' month.
    ''' </summary>
    Sub ShowMonth(ByVal selMonth As Integer)
        Me.RdoDocs_DdlMonth.Items.Clear()
        Dim listMonth As List(Of DropDownListDate_Data) = Shops.DropDownListDate.Month(langID)
        If listMonth.Count > 0 Then

            If selMonth = 0 Then
                For i As Integer = 0 To listMonth.Count - 1
                    Dim Item As New ListItem
                    Item.Text = listMonth.Item(i).Text
                    Item.Value = listMonth.Item(i).Value
                    Me.RdoDocs_DdlMonth.Items.Add(Item)
                Next
            Else
                For i As Integer = 0 To listMonth.Count - 1
                    If selMonth = listMonth.Item(i).Value Then
                        Dim Item As New ListItem
                        Item.Text = listMonth.Item(i).Text
                        Item.Value = listMonth.Item(i).Value
                        Me.RdoDocs_DdlMonth.Items.Add(Item)
                        Exit For
                    End If
                Next
            End If


        End If
    End Sub

    ''' <summary>
    ''' Always lists every month for the due-date side.
    ''' </summary>
    Sub ShowDueMonth()
        Me.RdoDues_DdlMonth.Items.Clear()

        Dim listDueMonth As List(Of DropDownListDate_Data) = Shops.DropDownListDate.Month(langID)
        If listDueMonth.Count > 0 Then
            For i As Integer = 0 To listDueMonth.Count - 1
                Dim Item As New ListItem
                Item.Text = listDueMonth.Item(i).Text
                Item.Value = listDueMonth.Item(i).Value
                Me.RdoDues_DdlMonth.Items.Add(Item)
            Next
        End If

    End Sub

    ''' <summary>
    ''' Same pattern as ShowYear: 0 lists every day value, and another value keeps only the matching
    ''' day. Days past a month's end are clamped later when the date is built.
    ''' </summary>
    Sub ShowDay(ByVal selDay As Integer)
        Me.RdoDocs_DdlDay.Items.Clear()
        Dim listDay As List(Of DropDownListDate_Data) = Shops.DropDownListDate.Day(langID)
        If listDay.Count > 0 Then

            If selDay = 0 Then
                For i As Integer = 0 To listDay.Count - 1
                    Dim Item As New ListItem
                    Item.Text = listDay.Item(i).Text
                    Item.Value = listDay.Item(i).Value
                    Me.RdoDocs_DdlDay.Items.Add(Item)
                Next
            Else
                For i As Integer = 0 To listDay.Count - 1
                    If selDay = listDay.Item(i).Value Then
                        Dim Item As New ListItem
                        Item.Text = listDay.Item(i).Text
                        Item.Value = listDay.Item(i).Value
                        Me.RdoDocs_DdlDay.Items.Add(Item)
                        Exit For
                    End If
                Next
            End If


        End If
    End Sub

    ''' <summary>
    ''' Always lists every day for the due-date side.
    ''' </summary>
    Sub ShowDueDay()
        Me.RdoDues_DdlDay.Items.Clear()

        Dim listDueDay As List(Of DropDownListDate_Data) = Shops.DropDownListDate.Day(langID)
        If listDueDay.Count > 0 Then
            For i As Integer = 0 To listDueDay.Count - 1
                Dim Item As New ListItem
                Item.Text = listDueDay.Item(i).Text
                Item.Value = listDueDay.Item(i).Value
                Me.RdoDues_DdlDay.Items.Add(Item)
            Next
        End If

    End Sub

    ''' <summary>
    ''' Attaches confirm prompts to save, approve and cancel, then enables or disables the toolbar
    ''' by the batch status. Approve and cancel also depend on objInv's staff permissions, and
    ''' creating in the New state depends on StaffCanPODocument.
    ''' </summary>
    Sub DisableButton(ByVal docData As DocumentBatch_Data)
        btnSave.Attributes("onclick") = "if (! confirm('" & msgSave & "')) return false;"
        btnAppove.Attributes("onclick") = "if (! confirm('" & msgApprove & "')) return false;"
        btnCancelDocment.Attributes("onclick") = "if (! confirm('" & msgCancel & "')) return false;"

        ' A status not named in any Case leaves every button as it was.
        Select Case docData.BatchStatus
            Case DocumentBatchStatus.Save
                btnCreateDocument.Disabled = True
                btnSearchRequestDocument.Disabled = True
                btnSeachDocument.Disabled = True
                btnSave.Disabled = False
                btnAppove.Disabled = True
                btnCancelDocment.Disabled = False
                btnPrint.Disabled = True
            Case DocumentBatchStatus.New
                If objInv.StaffCanPODocument = True Then
                    btnCreateDocument.Disabled = False
                Else
                    btnCreateDocument.Disabled = True
                End If
                btnSearchRequestDocument.Disabled = True
                btnSeachDocument.Disabled = False
                btnSave.Disabled = True
                btnAppove.Disabled = True
                btnCancelDocment.Disabled = True
                btnPrint.Disabled = True

                ' Only the New state locks all six date dropdowns.
                Me.RdoDocs_DdlDay.Enabled = False
                Me.RdoDocs_DdlMonth.Enabled = False
                Me.RdoDocs_DdlYear.Enabled = False
                Me.RdoDues_DdlDay.Enabled = False
                Me.RdoDues_DdlMonth.Enabled = False
                Me.RdoDues_DdlYear.Enabled = False
            Case DocumentBatchStatus.WaitingStoreItem
                btnCreateDocument.Disabled = False
                btnSeachDocument.Disabled = False
                btnSearchRequestDocument.Disabled = False
                btnSave.Disabled = False

                If objInv.StaffCanApproveDocument = True Then
                    btnAppove.Disabled = False
                Else
                    btnAppove.Disabled = True
                End If
                If objInv.StaffCanCancelDocument = True Then
                    btnCancelDocment.Disabled = False
                Else
                    btnCancelDocment.Disabled = True
                End If

                btnPrint.Disabled = True
            Case DocumentBatchStatus.Pause, DocumentBatchStatus.Void, DocumentBatchStatus.Approve, DocumentBatchStatus.PO
                btnCreateDocument.Disabled = False
                btnSearchRequestDocument.Disabled = True
                btnSeachDocument.Disabled = False
                btnSave.Disabled = True
                btnAppove.Disabled = True
                btnCancelDocment.Disabled = True
                btnPrint.Disabled = False
        End Select

    End Sub

    ''' <summary>
    ''' Fills the status filter and preselects Pause. SearchDocument treats a selected value of -1
    ''' as all statuses.
    ''' </summary>
    Sub ShowDocumentStatus()
        Dim objdocStatus As List(Of ListItem_Data) = Documents.Status(langID)
        ddlDocumentStatus.Items.Clear()
        If objdocStatus.Count > 0 Then
            For i As Integer = 0 To objdocStatus.Count - 1
                Dim Item As New ListItem
                Item.Text = objdocStatus.Item(i).Text
                Item.Value = objdocStatus.Item(i).Value
                ddlDocumentStatus.Items.Add(Item)
            Next
            ddlDocumentStatus.SelectedValue = DocumentBatchStatus.Pause
        End If
    End Sub

    ''' <summary>
    ''' Returns first and last name joined by two spaces, or an empty string when Staffs.StaffInfo
    ''' returns False.
    ''' </summary>
    Function StaffInfo(ByVal staffId As Integer) As String
        Dim objStaffData As Staff_Data = Nothing
        Dim result As String = ""
        Dim Returnstr As String = ""

        If Staffs.StaffInfo(objDB, objCnn, staffId, objStaffData, result) = True Then
            Returnstr = objStaffData.StaffFirstName & "  " & objStaffData.StaffLastName

        Else
            Returnstr = ""
        End If

        Return Returnstr
    End Function

    ''' <summary>
    ''' The docData parameter shadows the page field of the same name, so the search result goes to
    ''' the caller's object. Both branches copy its IDs into the hidden fields, so whatever the
    ''' search left there reaches the page even when it returns False.
    ''' </summary>
    Function CheckDocument(ByVal StaffID As Integer, ByRef resultText As String, ByRef foundDocument As Boolean, ByRef docData As DocumentBatch_Data) As Boolean
        If objInv.Batch_SearchWorkingBatchForThisStaff(StaffID, DocumentTypeID, foundDocument, docData, resultText) Then
            hdfDocumentID.Value = docData.DocumentBatchID
            hdfDocumentShopID.Value = docData.DocumentShopID
            Return True
        Else
            hdfDocumentID.Value = docData.DocumentBatchID
            hdfDocumentShopID.Value = docData.DocumentShopID
            Return False
        End If
    End Function

    ''' <summary>
    ''' Unlike CheckDocument, this fills the page-level docData field. Both branches copy
    ''' RequestBatchData's IDs into the hidden fields.
    ''' </summary>
    Function LoadNewDocument(ByVal ShopID As Integer, ByVal DocID As Integer, ByVal oldShopID As Integer, ByVal oldDocID As Integer, ByRef resultText As String) As Boolean

        If objInv.RequestPrepareBatch_LoadDocumentBatchDetail(DocID, ShopID, oldDocID, oldShopID, docData, resultText) Then

            hdfDocumentID.Value = docData.RequestBatchData.DocumentBatchID
            hdfDocumentShopID.Value = docData.RequestBatchData.DocumentShopID
            Return True
        Else

            hdfDocumentID.Value = docData.RequestBatchData.DocumentBatchID
            hdfDocumentShopID.Value = docData.RequestBatchData.DocumentShopID

            Return False
        End If
    End Function

    ''' <summary>
    ''' Closes the connection opened at the start of Page_Load.
    ''' </summary>
    Protected Sub Page_Unload(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Unload
        objCnn.Close()
    End Sub

    ''' <summary>
    ''' Searches request batches of the given type in the date range for InvId and renders them. It
    ''' then clears TRMatrixData, so any summary must be built after this call, as ShowReport does.
    ''' </summary>
    Sub SearchDocument(ByVal documentTypeID As Integer, ByVal docStatus As Integer, ByVal startDate As Date, ByVal endDate As Date, ByVal currentSelectBatchID() As Integer, ByVal currentSelectBatchShopID() As Integer)

        Dim searchDocumentBatchResult As New List(Of SearchDocumentBatchResult_Data)

        Dim searchString As String = ""
        ' -1 means all statuses and expands to the list "1,2,3,4,99". Any other value is passed as
        ' its own number, so 3 becomes "3".
        If docStatus = -1 Then
            searchString = "1,2,3,4,99"
        Else
            searchString = docStatus
        End If

        searchDocumentBatchResult = objInv.Batch_SearchRequestBatch(documentTypeID, searchString, startDate, endDate, InvId, False, True)
        DisplaySearchBatchResult(searchDocumentBatchResult, currentSelectBatchID, currentSelectBatchShopID)
        TRMatrixData.Text = ""

    End Sub

    ''' <summary>
    ''' Writes one table row per batch into TRRequestDocument, alternating row1/row0 classes
    ''' starting with row1. Each checkbox carries "batchID-shopID", the format
    ''' GetSelectBatchIDAndBatchShopIDFromRequestForm parses back. It is pre-checked when that pair
    ''' is in the current selection, so choices survive a re-search.
    ''' </summary>
    Sub DisplaySearchBatchResult(ByVal objData As List(Of SearchDocumentBatchResult_Data), ByVal currentSelectBatchID() As Integer, ByVal currentSelectBachShopID() As Integer)
        Dim i As Integer

        Dim j11 As Integer
        Dim row As Integer = 0

        Dim sb As New StringBuilder
        Dim selected As String = ""
        chk1.InnerHtml = " <input type=""checkbox"" id=""chks_11"" type=""checkbox"" class=""chks_11"">"
        If objData.Count > 0 Then
            For j11 = 0 To objData.Count - 1


                If row = 0 Then
                    sb.Append("<tr class=""row1"" >")
                    row = 1
                Else
                    sb.Append("<tr class=""row0"" >")
                    row = 0
                End If


                ' The ID and shop arrays are read at the same index and must be the same length.
                ' For example, with selection (12,3), only the row for batch 12 in shop 3 is
                ' checked.
                For i = 0 To currentSelectBatchID.Count - 1
                    If objData(j11).DocumentBatchID = currentSelectBatchID(i) And objData(j11).DocumentShopID = currentSelectBachShopID(i) Then
                        selected = "checked=""checked"""
                        Exit For
                    Else
                        selected = ""

                    End If
                Next
                sb.Append("<td style=""text-align:center;"">" & (j11 + 1) & "</td>")
                ' Every row checkbox is named "chk", so the checked values post back together and
                ' Request.Form("chk") returns them joined by commas, for example "12-3,15-1".
                sb.Append("<td style=""text-align:center;""><input type=""checkbox"" id=""cb" & j11 & """ class=""chks_12"" name=""chk"" value=""" & objData(j11).DocumentBatchID & "-" & objData(j11).DocumentShopID & """ " & selected & "></td>")
                sb.Append("<td>" & objData(j11).BatchNumber & "</td>")
                'DD/MM/YYYY
                sb.Append("<td style=""text-align:center;"">" & objData(j11).BatchDate.ToString("dd/MM/yyyy", InvC) & "</td>")
                sb.Append("<td>" & ShowStatusName(objData(j11).BatchStatus) & "</td>")
                Dim ShowDeliveryDate As String
                ' A delivery date equal to the Date default counts as unset and is shown as "-".
                If objData(j11).BatchDeliveryDate = Nothing Then
                    ShowDeliveryDate = "-"
                Else
                    ShowDeliveryDate = objData(j11).BatchDeliveryDate.ToString("dd/MM/yyyy", InvC)
                End If
                sb.Append("<td style=""text-align:center;"">" & ShowDeliveryDate & "</td>")
                ' The note is HTML-encoded, so any markup it contains is shown as text.
                sb.Append("<td>" & HttpUtility.HtmlEncode(objData(j11).BatchNote) & "</td>")
                sb.Append("<td></td>")

                sb.Append("</tr>")
            Next
        End If

        TRRequestDocument.Text = sb.ToString

    End Sub

    ''' <summary>
    ''' Builds the material summary for the selected batches and writes it to TRMatrixData. A Group
    ''' or Dept header row is added whenever that ID differs from the previous row's, and the item
    ''' number restarts after any header. If the module returns False or no rows, the body is empty
    ''' and resultText is not shown.
    ''' </summary>
    Sub SummaryReport(ByVal requestBatchID() As Integer, ByVal requestBatchShopID() As Integer)
        Dim sb As New StringBuilder

        Dim resultText As String = ""
        Dim j As Integer = 0
        Dim PreMatGroup As Integer = 0
        Dim PreMatDept As Integer = 0


        Dim iDeptCnt As Integer = 1
        Dim row As Integer = 0
        Dim objShopMaterial As New List(Of ListInventory_Data)
        Dim objSummaryMaterialReport As New List(Of SummaryMaterialInDocumentMatrixForm_Data)

        sb.Append("<table class=""adminlist"" cellspacing=""1"">")

        '' ส่วนหัว ''
        sb.Append("<thead>")
        sb.Append("<tr>")
        sb.Append("<th nowrap=""nowrap"" " & "style=""width: 5%; height: 25px;""" & ">#</th>")
        sb.Append("<th nowrap=""nowrap"" style=""width: 15%;"">" & lh6.Text & "</th>")
        sb.Append("<th nowrap=""nowrap"">" & lh7.Text & "</th>")
        sb.Append("<th nowrap=""nowrap"" style=""width: 10%;"">" & lh9.Text & "</th>")
        sb.Append("<th nowrap=""nowrap"" style=""width: 15%;"">" & lh8.Text & "</th>")
        sb.Append("</tr>")
        sb.Append("</thead>")
        sb.Append("<tbody>")
        If objInv.SummaryMaterialReport_PrepareFromSelectRequestPrepareBatchReportMatrixForm(requestBatchID, requestBatchShopID, objShopMaterial, objSummaryMaterialReport, resultText) Then
            If objSummaryMaterialReport.Count > 0 Then
                For j = 0 To objSummaryMaterialReport.Count - 1

                    ' PreMatGroup starts at 0, so the first row always gets a group header unless
                    ' its group ID is 0. For groups A, A, B, the items are numbered 1, 2, then 1
                    ' again under B's header.
                    If PreMatGroup <> objSummaryMaterialReport(j).MaterialGroupID Then
                        sb.Append("<tr class=""row0"" >")
                        sb.Append("<td style=""text-align:center;""></td>")
                        sb.Append("<td colspan=""4""><b>" & "Group : " & objSummaryMaterialReport(j).MaterialGroupName & "</b></td>")
                        sb.Append("</tr>")
                        iDeptCnt = 0
                    End If

                    ' A department header is also added on a department change inside the same
                    ' group.
                    If PreMatDept <> objSummaryMaterialReport(j).MaterialDeptID Then
                        sb.Append("<tr class=""row0"" >")
                        sb.Append("<td style=""text-align:center;""></td>")
                        sb.Append("<td colspan=""4""><b>" & "Dept : " & objSummaryMaterialReport(j).MaterialDeptName & "</b></td>")
                        sb.Append("</tr>")
                        iDeptCnt = 0
                    End If

                    ' The row1/row0 striping continues across header rows, and header rows
                    ' themselves are always row0.
                    If row = 0 Then
                        sb.Append("<tr class=""row1"" >")

                        row = 1
                    Else
                        sb.Append("<tr class=""row0"" >")
                        row = 0
                    End If


                    ' Because headers reset iDeptCnt to 0, the first item under a header shows
                    ' "1.".
                    sb.Append("<td style=""text-align:center;"">" & (iDeptCnt + 1) & ".</td>")
                    sb.Append("<td>" & objSummaryMaterialReport(j).MaterialDisplayData.MaterialData.MaterialCode & "</td>")

                    sb.Append("<td>" & objSummaryMaterialReport(j).MaterialDisplayData.MaterialData.MaterialName & "</td>")

                    sb.Append("<td>" & objSummaryMaterialReport(j).MaterialDisplayData.TotalDisplayAmount.ToString(formatObject.MaterialQtyFormat, InvC) & "</td>")

                    sb.Append("<td>" & objSummaryMaterialReport(j).MaterialDisplayData.MaterialData.UnitLargeName & "</td>")

                    sb.Append("</tr>")
                    ' These are stored after the row is written so the next row compares against
                    ' this one.
                    PreMatGroup = objSummaryMaterialReport(j).MaterialGroupID
                    PreMatDept = objSummaryMaterialReport(j).MaterialDeptID

                    iDeptCnt += 1
                Next
            End If
        End If

        ' The footer holds an empty pagination div spanning the five columns.
        sb.Append("</tbody>")
        sb.Append("<tfoot>")
        sb.Append("<tr style=""height:25px;"">")
        sb.Append("<td colspan=""5"">")
        sb.Append("<div class=""pagination"">")
        sb.Append("</div>")
        sb.Append("</td>")
        sb.Append("</tr>")
        sb.Append("</tfoot>")
        sb.Append("</table>")

        TRMatrixData.Text = sb.ToString
    End Sub

    ''' <summary>
    ''' Reads the posted selection and re-runs the batch search so the list keeps its checks. It
    ''' then asks objInv for standard material use across the selected batches and renders it as a
    ''' flat, numbered table without group rows. On failure the module's message replaces the table;
    ''' with nothing selected, only the headers are shown.
    ''' </summary>
    Sub DisplaySummaryMaterialUseFromPrefinishMaterial()
        Dim objSummaryPrefinishStandard As New List(Of PrefinishStandardMaterial_Data)

        Dim selectBatchID() As Integer = {}
        Dim selectBatchShopID() As Integer = {}
        GetSelectBatchIDAndBatchShopIDFromRequestForm(selectBatchID, selectBatchShopID)

        ' The search runs only when all six dropdowns hold a value above -1.
        If RdoDocs_DdlYear.SelectedValue > -1 And RdoDocs_DdlMonth.SelectedValue > -1 And RdoDocs_DdlDay.SelectedValue > -1 And _
            RdoDues_DdlYear.SelectedValue > -1 And RdoDues_DdlMonth.SelectedValue > -1 And RdoDues_DdlDay.SelectedValue > -1 Then

            ' The day is clamped to the month's length, so day 31 with February of a non-leap year
            ' becomes day 28 instead of raising an error.
            Dim StartDueDate As Date = New Date(RdoDocs_DdlYear.SelectedValue, RdoDocs_DdlMonth.SelectedValue, Math.Min(CInt(RdoDocs_DdlDay.SelectedValue), Date.DaysInMonth(RdoDocs_DdlYear.SelectedValue, RdoDocs_DdlMonth.SelectedValue)))
            Dim EndDueDate As Date = New Date(RdoDues_DdlYear.SelectedValue, RdoDues_DdlMonth.SelectedValue, Math.Min(CInt(RdoDues_DdlDay.SelectedValue), Date.DaysInMonth(RdoDues_DdlYear.SelectedValue, RdoDues_DdlMonth.SelectedValue)))
            SearchDocument(DocumentTypeID, ddlDocumentStatus.SelectedValue, StartDueDate, EndDueDate, selectBatchID, selectBatchShopID)
        End If

        Dim result As String = ""
        If selectBatchID.Length <> 0 Then
            ' Failure writes the module's message into TRMatrixData and stops before any table is
            ' built.
            If objInv.PrefinishDocument_StandardMaterialFromMultipleDocumentBatch(selectBatchID, selectBatchShopID, False, True, False, objSummaryPrefinishStandard, result) = False Then
                TRMatrixData.Text = result
                Exit Sub
            End If
        End If

        Dim sb As New StringBuilder()

        Dim j As Integer = 0
        Dim PreMatGroup As Integer = 0
        Dim PreMatDept As Integer = 0
        Dim row As Integer = 0

        sb.Append("<table class=""adminlist"" cellspacing=""1"">")

        '' ส่วนหัว ''
        sb.Append("<thead>")
        sb.Append("<tr>")
        sb.Append("<th nowrap=""nowrap"" " & "style=""width: 5%; height: 25px;""" & ">#</th>")
        sb.Append("<th nowrap=""nowrap"" style=""width: 15%;"">" & lh6.Text & "</th>")
        sb.Append("<th nowrap=""nowrap"">" & lh7.Text & "</th>")
        sb.Append("<th nowrap=""nowrap"" style=""width: 10%;"">" & lh9.Text & "</th>")
        sb.Append("<th nowrap=""nowrap"" style=""width: 15%;"">" & lh8.Text & "</th>")
        sb.Append("</tr>")
        sb.Append("</thead>")
        sb.Append("<tbody>")
        ' Every row uses the row0 class and is numbered j + 1.
        If objSummaryPrefinishStandard.Count > 0 Then
            For j = 0 To objSummaryPrefinishStandard.Count - 1


                sb.Append("<tr class=""row0"" >")
                sb.Append("<td style=""text-align:center;"">" & (j + 1) & ".</td>")
                sb.Append("<td>" & objSummaryPrefinishStandard(j).MaterialData.MaterialCode & "</td>")

                sb.Append("<td>" & objSummaryPrefinishStandard(j).MaterialData.MaterialName & "</td>")

                sb.Append("<td>" & objSummaryPrefinishStandard(j).StandardDisplayAmount.ToString(formatObject.MaterialQtyFormat, InvC) & "</td>")

                sb.Append("<td>" & objSummaryPrefinishStandard(j).MaterialData.UnitLargeName & "</td>")

                sb.Append("</tr>")
            Next
        End If

        sb.Append("</tbody>")
        sb.Append("<tfoot>")
        sb.Append("<tr style=""height:25px;"">")
        sb.Append("<td colspan=""5"">")
        sb.Append("<div class=""pagination"">")
        sb.Append("</div>")
        sb.Append("</td>")
        sb.Append("</tr>")
        sb.Append("</tfoot>")
        sb.Append("</table>")

        TRMatrixData.Text = sb.ToString
    End Sub

    ''' <summary>
    ''' Parses the posted "chk" value into two parallel arrays, for example "12-3,15-1" into IDs
    ''' {12,15} and shops {3,1}. Both ByRef arrays are first reset to zero length, so the caller
    ''' always gets fresh arrays, empty when nothing was posted.
    ''' </summary>
    Private Sub GetSelectBatchIDAndBatchShopIDFromRequestForm(ByRef selectBatchID() As Integer, ByRef selectBatchShopID() As Integer)
        Dim selectBatchStr As String = Request.Form("chk")
        If selectBatchStr Is Nothing Then
            selectBatchStr = ""
        End If

        ReDim selectBatchID(-1)
        ReDim selectBatchShopID(-1)

        If selectBatchStr = "" Then
            Exit Sub
        End If

        Dim selectBatchStr2() As String = Split(selectBatchStr, ",")

        Dim i As Integer
        Dim id1 As Integer
        Dim id2 As Integer
        For i = 0 To selectBatchStr2.Length - 1
            ' Blank pieces, such as one left by a trailing comma, are skipped.
            If Trim(selectBatchStr2(i)) <> "" Then
                Dim KeyID() As String = Split(selectBatchStr2(i), "-")
                ' A piece with fewer than two parts is ignored, and parts after the second are
                ' dropped, so "12-3-9" yields 12 and 3.
                If KeyID.Length >= 2 Then
                    If IsNumeric(KeyID(0)) = True Then
                        id1 = CInt(KeyID(0))
                    Else
                        id1 = -1
                    End If
                    If IsNumeric(KeyID(1)) = True Then
                        id2 = CInt(KeyID(1))
                    Else
                        id2 = -1
                    End If
                    ' -1 marks a failed parse, so a pair is kept only when both parts are numeric.
                    If id1 <> -1 And id2 <> -1 Then
                        ' Each kept pair grows both arrays by one together, which keeps index i of
                        ' one matching index i of the other.
                        ReDim Preserve selectBatchID(selectBatchID.Length)
                        selectBatchID(selectBatchID.Length - 1) = id1

                        ReDim Preserve selectBatchShopID(selectBatchShopID.Length)
                        selectBatchShopID(selectBatchShopID.Length - 1) = id2

                    End If
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Redraws the batch list with the posted selection, then builds the summary. This order
    ''' matters because SearchDocument clears TRMatrixData.
    ''' </summary>
    Sub ShowReport()

        Dim selectBatchID() As Integer = {}
        Dim selectBatchShopID() As Integer = {}
        GetSelectBatchIDAndBatchShopIDFromRequestForm(selectBatchID, selectBatchShopID)


        If RdoDocs_DdlYear.SelectedValue > -1 And RdoDocs_DdlMonth.SelectedValue > -1 And RdoDocs_DdlDay.SelectedValue > -1 And _
            RdoDues_DdlYear.SelectedValue > -1 And RdoDues_DdlMonth.SelectedValue > -1 And RdoDues_DdlDay.SelectedValue > -1 Then

            Dim StartDueDate As Date = New Date(RdoDocs_DdlYear.SelectedValue, RdoDocs_DdlMonth.SelectedValue, Math.Min(CInt(RdoDocs_DdlDay.SelectedValue), Date.DaysInMonth(RdoDocs_DdlYear.SelectedValue, RdoDocs_DdlMonth.SelectedValue)))
            Dim EndDueDate As Date = New Date(RdoDues_DdlYear.SelectedValue, RdoDues_DdlMonth.SelectedValue, Math.Min(CInt(RdoDues_DdlDay.SelectedValue), Date.DaysInMonth(RdoDues_DdlYear.SelectedValue, RdoDues_DdlMonth.SelectedValue)))

            SearchDocument(DocumentTypeID, ddlDocumentStatus.SelectedValue, StartDueDate, EndDueDate, selectBatchID, selectBatchShopID)
        End If

        ' The summary is built even when the date check skips the search, and with empty arrays
        ' when nothing is checked.
        SummaryReport(selectBatchID, selectBatchShopID)
    End Sub

    ''' <summary>
    ''' Loads the full status list on every call, which is once per rendered row, and returns the
    ''' text of the last matching value, or an empty string when none matches.
    ''' </summary>
    Public Function ShowStatusName(ByVal statusID As Integer) As String
        Dim strStatus As String = ""
        Dim objdocStatus As List(Of ListItem_Data) = Documents.Status(langID)
        If objdocStatus.Count > 0 Then
            For j As Integer = 0 To objdocStatus.Count - 1
                If objdocStatus.Item(j).Value = statusID Then
                    strStatus = objdocStatus.Item(j).Text
                End If
            Next
        End If
        Return strStatus
    End Function

    Protected Sub btnSearchBatch_ServerClick(ByVal sender As Object, ByVal e As EventArgs) Handles btnSearchBatch.ServerClick
        If RdoDocs_DdlYear.SelectedValue > -1 And RdoDocs_DdlMonth.SelectedValue > -1 And RdoDocs_DdlDay.SelectedValue > -1 And _
               RdoDues_DdlYear.SelectedValue > -1 And RdoDues_DdlMonth.SelectedValue > -1 And RdoDues_DdlDay.SelectedValue > -1 Then

            Dim StartDueDate As Date = New Date(RdoDocs_DdlYear.SelectedValue, RdoDocs_DdlMonth.SelectedValue, Math.Min(CInt(RdoDocs_DdlDay.SelectedValue), Date.DaysInMonth(RdoDocs_DdlYear.SelectedValue, RdoDocs_DdlMonth.SelectedValue)))
            Dim EndDueDate As Date = New Date(RdoDues_DdlYear.SelectedValue, RdoDues_DdlMonth.SelectedValue, Math.Min(CInt(RdoDues_DdlDay.SelectedValue), Date.DaysInMonth(RdoDues_DdlYear.SelectedValue, RdoDues_DdlMonth.SelectedValue)))

            ' A fresh search passes empty selection arrays, so no row comes back checked.
            Dim selectBatchID() As Integer = {}
            Dim selectBatchShopID() As Integer = {}
            SearchDocument(DocumentTypeID, ddlDocumentStatus.SelectedValue, StartDueDate, EndDueDate, selectBatchID, selectBatchShopID)
        End If
    End Sub

    Protected Sub btnShowReport_ServerClick(ByVal sender As Object, ByVal e As EventArgs) Handles btnShowReport.ServerClick
        ShowReport()
    End Sub

    ''' <summary>
    ''' Acts only when at least one batch is checked. It opens the report page with exAction=1, the
    ''' posted selection and pms_url. The whole URL is passed through JavaScriptStringEncode so it
    ''' fits inside the single-quoted literal. ShowReport then redraws the list and summary behind
    ''' the popup.
    ''' </summary>
    Protected Sub btnPrint_ServerClick(ByVal sender As Object, ByVal e As EventArgs) Handles btnPrint.ServerClick
        If Request.Form("chk") <> "" Then
            Dim strJavascript As String = ""
            strJavascript = "window.open('" & HttpUtility.JavaScriptStringEncode("Report/CRReportSummaryPrepareDocumentFormMaterials.aspx?exAction=1&chk=" & HttpUtility.UrlEncode(Request.Form("chk")) & pms_url & "&selInvID=1") & "','_blank','location=1,status=1,scrollbars=1,width=980,height=600')"

            ' All the report buttons register their script under the same key, and only one of
            ' them runs per postback.
            Page.ClientScript.RegisterStartupScript(Me.GetType(), "KEY", strJavascript, True)
            ShowReport()
        End If
    End Sub

    ''' <summary>
    ''' Same as printing except exAction=2. The selection check and the redraw are identical.
    ''' </summary>
    Protected Sub btnExportToCSV_ServerClick(ByVal sender As Object, ByVal e As EventArgs) Handles btnExportToCSV.ServerClick
        If Request.Form("chk") <> "" Then
            Dim strJavascript As String = ""
            strJavascript = "window.open('" & HttpUtility.JavaScriptStringEncode("Report/CRReportSummaryPrepareDocumentFormMaterials.aspx?exAction=2&chk=" & HttpUtility.UrlEncode(Request.Form("chk")) & pms_url & "&selInvID=1") & "','_blank','location=1,status=1,scrollbars=1,width=980,height=600')"
            Page.ClientScript.RegisterStartupScript(Me.GetType(), "KEY", strJavascript, True)
            ShowReport()
        End If

    End Sub

    Protected Sub btnShowReportSummaryPrefinish_ServerClick(ByVal sender As Object, ByVal e As EventArgs) Handles btnShowReportSummaryPrefinish.ServerClick
        DisplaySummaryMaterialUseFromPrefinishMaterial()
    End Sub

    ''' <summary>
    ''' Unlike print and export, this does not check for a selection or redraw the page. It adds
    ''' DocumentID and DocumentShopID from this page's own query string and uses exAction=3.
    ''' </summary>
    Protected Sub btnPrintSummaryByPrefinish_ServerClick(ByVal sender As Object, ByVal e As EventArgs) Handles btnPrintSummaryByPrefinish.ServerClick
        Dim strJavascript As String = ""

        strJavascript = "window.open('" & HttpUtility.JavaScriptStringEncode("Report/CRReportSummaryPrepareDocumentFormMaterials.aspx?exAction=3&chk=" & HttpUtility.UrlEncode(Request.Form("chk")) & "&DocumentID=" & HttpUtility.UrlEncode(Request.QueryString("DocumentID")) & "&DocumentShopID=" & HttpUtility.UrlEncode(Request.QueryString("DocumentShopID")) & pms_url & "&selInvID=1") & "','_blank','location=1,status=1,scrollbars=1,width=980,height=600')"

        Page.ClientScript.RegisterStartupScript(Me.GetType(), "KEY", strJavascript, True)
    End Sub

End Class
