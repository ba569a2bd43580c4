Imports System.Diagnostics
Imports System.Net.Http
Imports System.Text.RegularExpressions

' Talks HTTP to the site that test.sh starts, and SQL to its database through the mysql client.
Module Site

    Public ReadOnly Client As New HttpClient With {.BaseAddress = New Uri("http://127.0.0.1:8080/")}
    Public Const PageUrl As String = "PackingManagementSummary.aspx?InvenID=1&LangID=2&StaffID=2&StaffRoleID=2&DocumentTypeID=3"

    Function GetText(url As String) As String
        Return Client.GetStringAsync(url).Result
    End Function

    Function Selected(html As String, listName As String) As String
        Dim list As String = Regex.Match(html, "<select name=""" & listName & """.*?</select>", RegexOptions.Singleline).Value
        Return Regex.Match(list, "selected=""selected"" value=""([^""]*)""").Groups(1).Value
    End Function

    ' Posts the page back as a browser does when the button is clicked: the hidden fields, each list's
    ' selected value unless fields ("name=value", "chk=1-1") give another, the button as event target.
    Function PostBack(html As String, button As String, ParamArray fields() As String) As String
        Dim form As New List(Of KeyValuePair(Of String, String))
        For Each m As Match In Regex.Matches(html, "<input type=""hidden"" name=""(__(?!EVENTTARGET)\w+)"" id=""\w+"" value=""([^""]*)""")
            form.Add(New KeyValuePair(Of String, String)(m.Groups(1).Value, Net.WebUtility.HtmlDecode(m.Groups(2).Value)))
        Next
        form.Add(New KeyValuePair(Of String, String)("__EVENTTARGET", button))
        For Each m As Match In Regex.Matches(html, "<select name=""(\w+)""")
            Dim name As String = m.Groups(1).Value
            If Not fields.Any(Function(f) f.StartsWith(name & "=")) Then form.Add(New KeyValuePair(Of String, String)(name, Selected(html, name)))
        Next
        For Each f As String In fields
            form.Add(New KeyValuePair(Of String, String)(f.Split("="c)(0), f.Split("="c)(1)))
        Next
        Return Client.PostAsync(PageUrl, New FormUrlEncodedContent(form)).Result.Content.ReadAsStringAsync().Result
    End Function

    Sub Sql(statement As String)
        Using p As Process = Process.Start(New ProcessStartInfo("mysql", {"inventory", "-e", statement}))
            p.WaitForExit()
            If p.ExitCode <> 0 Then Throw New Exception("mysql failed: " & statement)
        End Using
    End Sub

End Module
