Imports System.Data
Imports System.Globalization
Imports MySql.Data.MySqlClient
Imports POSInventoryPOROModule
Imports POSMySQL.POSControl
Imports pRoMiSeLanguage

Namespace ClsWebInventory

    ''' <summary>
    ''' Carries one shop ID that the role may use, as filled by Shops.InventoryDefault.
    ''' </summary>
    Public Class Shop_Data
        Public ShopID As Integer
    End Class

    Public Class Staff_Data
        Public StaffFirstName As String
        Public StaffLastName As String
    End Class

    ''' <summary>
    ''' A text and integer value pair for drop-down lists; Documents.Status uses it directly, and
    ''' the date lists use it through DropDownListDate_Data.
    ''' </summary>
    Public Class ListItem_Data
        Public Text As String
        Public Value As Integer
    End Class

    Public Class DropDownListDate_Data
        Inherits ListItem_Data
    End Class

    Public Class InventoryUtil

        ''' <summary>
        ''' Returns the text at index only when the index lies within the list; a negative index or
        ''' one past the end gives defaultText instead of throwing, e.g. index 14 in a list of 10
        ''' texts returns defaultText.
        ''' </summary>
        Public Shared Function GetLangText(ByVal listLang As List(Of Language_Data), ByVal index As Integer, ByVal defaultText As String) As String
            If index >= 0 AndAlso index < listLang.Count Then
                Return listLang(index).Lang
            End If
            Return defaultText
        End Function

    End Class

    Public Class Shops

        ' Fills the list with the shops that the staff role may use; the first of them is the staff's current shop.
        Public Shared Sub InventoryDefault(ByVal objDB As CDBUtil, ByVal objCnn As MySqlConnection, ByVal staffRoleID As Integer, ByVal listShopCanAccess As List(Of Shop_Data), ByRef staffCurrentShop As String)
            ' The list is emptied first, so it ends up holding only this role's shops, and the
            ' ORDER BY makes the current shop the lowest ShopID.
            listShopCanAccess.Clear()
            For Each row As DataRow In objDB.List("SELECT s.ShopID FROM Shops s INNER JOIN StaffRoleShop r ON r.ShopID = s.ShopID WHERE r.StaffRoleID = @p0 ORDER BY s.ShopID", objCnn, staffRoleID).Rows
                listShopCanAccess.Add(New Shop_Data With {.ShopID = row("ShopID")})
            Next
            ' When the role has no shops, the list stays empty and staffCurrentShop keeps whatever
            ' the caller passed in; otherwise the ShopID number is stored as its text.
            If listShopCanAccess.Count > 0 Then
                staffCurrentShop = listShopCanAccess(0).ShopID
            End If
        End Sub

        Public Class DropDownListDate

            ' The current year and the years before it, count in all.
            Public Shared Function Year(ByVal langID As Integer, ByVal count As Integer) As List(Of DropDownListDate_Data)
                Dim listYear As New List(Of DropDownListDate_Data)
                For i As Integer = 0 To count - 1
                    listYear.Add(New DropDownListDate_Data With {.Text = Now.Year - i, .Value = Now.Year - i})
                Next
                Return listYear
            End Function

            Public Shared Function Month(ByVal langID As Integer) As List(Of DropDownListDate_Data)
                ' The invariant culture's English names are the default; langID 1 swaps in the
                ' Thai names and any other langID keeps English, and index i-1 maps month value 1
                ' to the first name.
                Dim monthNames() As String = CultureInfo.InvariantCulture.DateTimeFormat.MonthNames
                If langID = 1 Then
                    monthNames = {"มกราคม", "กุมภาพันธ์", "มีนาคม", "เมษายน", "พฤษภาคม", "มิถุนายน", "กรกฎาคม", "สิงหาคม", "กันยายน", "ตุลาคม", "พฤศจิกายน", "ธันวาคม"}
                End If
                Dim listMonth As New List(Of DropDownListDate_Data)
                For i As Integer = 1 To 12
                    listMonth.Add(New DropDownListDate_Data With {.Text = monthNames(i - 1), .Value = i})
                Next
                Return listMonth
            End Function

            Public Shared Function Day(ByVal langID As Integer) As List(Of DropDownListDate_Data)
                Dim listDay As New List(Of DropDownListDate_Data)
                ' There are always 31 entries whatever month is chosen, so a day such as 31 can be
                ' paired with February; Text is the day number as text.
                For i As Integer = 1 To 31
                    listDay.Add(New DropDownListDate_Data With {.Text = i, .Value = i})
                Next
                Return listDay
            End Function

        End Class

    End Class

    Public Class Documents

        ' -1 (all) and the batch statuses that a search can choose.
        Public Shared Function Status(ByVal langID As Integer) As List(Of ListItem_Data)
            ' statusNames and statusIDs are parallel by index, so both must keep the same length
            ' and order; -1 comes first to mean all statuses, and New and PO are not offered.
            Dim statusNames() As String = {"All", "Save", "Waiting store item", "Pause", "Approve", "Void"}
            If langID = 1 Then
                statusNames = {"ทั้งหมด", "บันทึก", "รอสินค้าจากคลัง", "พักไว้", "อนุมัติ", "ยกเลิก"}
            End If
            Dim statusIDs() As Integer = {-1, DocumentBatchStatus.Save, DocumentBatchStatus.WaitingStoreItem, DocumentBatchStatus.Pause, DocumentBatchStatus.Approve, DocumentBatchStatus.Void}
            Dim listStatus As New List(Of ListItem_Data)
            For i As Integer = 0 To statusIDs.Length - 1
                listStatus.Add(New ListItem_Data With {.Text = statusNames(i), .Value = statusIDs(i)})
            Next
            Return listStatus
        End Function

    End Class

    Public Class Staffs

        Public Shared Function StaffInfo(ByVal objDB As CDBUtil, ByVal objCnn As MySqlConnection, ByVal staffID As Integer, ByRef staffData As Staff_Data, ByRef resultText As String) As Boolean
            Try
                Dim dtStaff As DataTable = objDB.List("SELECT StaffFirstName, StaffLastName FROM Staffs WHERE StaffID = @p0", objCnn, staffID)
                ' A missing staff row returns False with a message and leaves staffData as passed;
                ' query errors are caught and their message is returned the same way.
                If dtStaff.Rows.Count = 0 Then
                    resultText = "Staff " & staffID & " not found"
                    Return False
                End If
                staffData = New Staff_Data With {.StaffFirstName = dtStaff.Rows(0)("StaffFirstName"), .StaffLastName = dtStaff.Rows(0)("StaffLastName")}
                Return True
            Catch ex As Exception
                resultText = ex.Message
                Return False
            End Try
        End Function

    End Class

End Namespace
