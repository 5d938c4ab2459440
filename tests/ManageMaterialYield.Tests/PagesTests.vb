''' <summary>
''' Drives the pages that start.sh serves at http://127.0.0.1:8080/ on db/schema.sql's sample data,
''' as a browser does. The tests share one class, so they run one at a time; each puts back what it
''' changes.
''' </summary>
Public Class PagesTests
    Private Shared ReadOnly Client As New HttpClient With {.BaseAddress = New Uri("http://127.0.0.1:8080/Preferences/")}
    Private Const PorkLoinRow As String = "<td>M002</td>"
    Private Const TooLarge As String = "10000000000000000"
    Private Const NotSaved As String = "The setting could not be saved."

    Private Shared Function GetPage(ByVal url As String) As String
        Return Client.GetStringAsync(url).Result
    End Function

    ''' <summary>
    ''' What a browser posts from the page's form before a button is added: hidden fields, text
    ''' boxes and the selected (else first) item of each list that is not disabled.
    ''' </summary>
    Private Shared Function FormOf(ByVal html As String) As Dictionary(Of String, String)
        Dim form As New Dictionary(Of String, String)
        For Each input As Match In Regex.Matches(html, "<input ([^>]*)>")
            Dim attributes = AttributesOf(input.Groups(1).Value)
            If attributes("type") <> "submit" Then form(attributes("name")) = If(attributes.ContainsKey("value"), attributes("value"), "")
        Next
        For Each list As Match In Regex.Matches(html, "<select ([^>]*)>(.*?)</select>", RegexOptions.Singleline)
            Dim attributes = AttributesOf(list.Groups(1).Value)
            Dim items = Regex.Matches(list.Groups(2).Value, "<option (selected=""selected"" )?value=""([^""]*)""")
            If items.Count > 0 AndAlso Not attributes.ContainsKey("disabled") Then
                form(attributes("name")) = WebUtility.HtmlDecode(If(items.FirstOrDefault(Function(item) item.Groups(1).Success), items(0)).Groups(2).Value)
            End If
        Next
        Return form
    End Function

    Private Shared Function AttributesOf(ByVal tag As String) As Dictionary(Of String, String)
        Return Regex.Matches(tag, "([\w]+)=""([^""]*)""").ToDictionary(Function(m) m.Groups(1).Value, Function(m) WebUtility.HtmlDecode(m.Groups(2).Value))
    End Function

    ''' <summary>
    ''' Posts the page's form back to url with the given name, value pairs over it, following a
    ''' redirect. Returns the page that comes back and its path.
    ''' </summary>
    Private Shared Function Post(ByVal url As String, ByVal html As String, ByVal ParamArray fields As String()) As (Html As String, Path As String)
        Dim form = FormOf(html)
        For i = 0 To fields.Length - 2 Step 2 : form(fields(i)) = fields(i + 1) : Next
        Dim response = Client.PostAsync(url, New FormUrlEncodedContent(form)).Result
        Return (response.Content.ReadAsStringAsync().Result, response.RequestMessage.RequestUri.AbsolutePath)
    End Function

    Private Shared Function ItemsOf(ByVal html As String, ByVal listName As String) As String()
        Dim list = Regex.Match(html, "<select name=""" & listName & """[^>]*>(.*?)</select>", RegexOptions.Singleline)
        Return Regex.Matches(list.Groups(1).Value, "<option[^>]*>([^<]*)</option>").Select(Function(m) WebUtility.HtmlDecode(m.Groups(1).Value)).ToArray()
    End Function

    <Fact>
    Public Sub StartPageAnswersWithItsForm()
        Assert.Contains("<form name=""form1""", GetPage("/"))
    End Sub

    <Fact>
    Public Sub ListShowsEachSavedSetting()
        Dim html = GetPage("ListYield.aspx")
        Assert.Contains("<td style=""text-align:center;"">1.</td><td>M001</td><td>Pork belly</td><td style=""text-align:center;"">8.50</td>" &
                        "<td style=""text-align:center;"">10.00</td><td>Kilogram</td>", html)
        Assert.Contains("href=""../Preferences/AddYield.aspx?op=1&groupid=1&deptid=1&materialid=1&unitid=1""><img src=""../images/BackOffice/edit.png"">", html)
        Assert.Contains("href=""../Preferences/ListYield.aspx?op=del&materialid=1""><img src=""../images/BackOffice/delete.png"">", html)
    End Sub

    <Fact>
    Public Sub DeleteRemovesTheSetting()
        ' Pork loin, the first material on the add page, gets a setting of its own to delete.
        Assert.Contains(PorkLoinRow, Post("AddYield.aspx", GetPage("AddYield.aspx"), "txtYieldQty", "1", "txtReceiveQty", "2", "btnSave", "Save").Html)
        Assert.DoesNotContain(PorkLoinRow, GetPage("ListYield.aspx?op=del&materialid=2"))
    End Sub

    <Fact>
    Public Sub AddRefillsTheListsBelowAChoiceAndSaves()
        Dim html = Post("AddYield.aspx", GetPage("AddYield.aspx"), "__EVENTTARGET", "ddlmaterialgroup", "ddlmaterialgroup", "2").Html
        Assert.Equal({"Leafy"}, ItemsOf(html, "ddlmaterialdept"))
        Assert.Equal({"M004 : Lettuce", "M005 : Cabbage"}, ItemsOf(html, "ddlMaterial"))
        html = Post("AddYield.aspx", html, "__EVENTTARGET", "ddlmaterialgroup", "ddlmaterialgroup", "1").Html
        ' Pork belly already has a setting.
        Assert.Equal({"M002 : Pork loin"}, ItemsOf(html, "ddlMaterial"))
        html = Post("AddYield.aspx", html, "__EVENTTARGET", "ddlmaterialdept", "ddlmaterialdept", "2").Html
        Assert.Equal({"M003 : Chicken breast"}, ItemsOf(html, "ddlMaterial"))
        ' Its ratio to Crate is deleted.
        Assert.Equal({"Box"}, ItemsOf(html, "ddlUnitName"))
        Try
            ' Too large for the amount column, so the insert fails and the page says so.
            Dim failed = Post("AddYield.aspx", html, "txtYieldQty", TooLarge, "txtReceiveQty", "5", "btnSave", "Save")
            Assert.Equal("/Preferences/AddYield.aspx", failed.Path)
            Assert.Contains(NotSaved, failed.Html)
            Dim saved = Post("AddYield.aspx", html, "txtYieldQty", "4", "txtReceiveQty", "5", "btnSave", "Save")
            Assert.Equal("/Preferences/ListYield.aspx", saved.Path)
            Assert.Contains("<td>M003</td><td>Chicken breast</td><td style=""text-align:center;"">4.00</td>" &
                            "<td style=""text-align:center;"">5.00</td><td>Box</td>", saved.Html)
        Finally
            GetPage("ListYield.aspx?op=del&materialid=3")
        End Try
    End Sub

    <Fact>
    Public Sub SaveRejectsAnAmountThatIsNotANumber()
        Dim result = Post("AddYield.aspx", GetPage("AddYield.aspx"), "txtYieldQty", "abc", "txtReceiveQty", "2", "btnSave", "Save")
        Assert.Contains("ตรวจสอบค่าจำนวน Yield อีกครั้ง", result.Html)
        result = Post("AddYield.aspx", result.Html, "txtYieldQty", "1", "txtReceiveQty", "x", "btnSave", "Save")
        Assert.Contains("ตรวจสอบค่าจำนวนรับอีกครั้ง", result.Html)
        Assert.DoesNotContain(PorkLoinRow, GetPage("ListYield.aspx"))
    End Sub

    <Fact>
    Public Sub EditShowsTheStoredSettingAndUpdatesIt()
        Const url As String = "AddYield.aspx?op=1&groupid=1&deptid=1&materialid=1&unitid=1"
        Dim html = GetPage(url)
        Dim form = FormOf(html)
        Assert.Equal("8.50", form("txtYieldQty"))
        Assert.Equal("10.00", form("txtReceiveQty"))
        ' The locked lists are disabled, so a browser does not post them.
        Assert.False(form.ContainsKey("ddlmaterialgroup") OrElse form.ContainsKey("ddlmaterialdept") OrElse form.ContainsKey("ddlMaterial"))
        Assert.Contains("name=""btnUpdate""", html)
        Assert.DoesNotContain("name=""btnSave""", html)
        Try
            Assert.Contains(NotSaved, Post(url, html, "txtYieldQty", TooLarge, "txtReceiveQty", "9", "ddlUnitName", "2", "btnUpdate", "Update").Html)
            Dim updated = Post(url, html, "txtYieldQty", "7", "txtReceiveQty", "9", "ddlUnitName", "2", "btnUpdate", "Update")
            Assert.Contains("<td>M001</td><td>Pork belly</td><td style=""text-align:center;"">7.00</td>" &
                            "<td style=""text-align:center;"">9.00</td><td>Box</td>", updated.Html)
        Finally
            Post(url, GetPage(url), "txtYieldQty", "8.5", "txtReceiveQty", "10", "ddlUnitName", "1", "btnUpdate", "Update")
        End Try
    End Sub

    <Fact>
    Public Sub CancelReturnsToTheListAndStoresNothing()
        Dim result = Post("AddYield.aspx", GetPage("AddYield.aspx"), "txtYieldQty", "1", "txtReceiveQty", "2", "btnCancel", "Cancel")
        Assert.Equal("/Preferences/ListYield.aspx", result.Path)
        Assert.DoesNotContain(PorkLoinRow, result.Html)
    End Sub

    <Fact>
    Public Sub AGroupWithNoDepartmentLeavesThePlaceholderAloneAndDropsTheFilters()
        Dim html = Post("AddYield.aspx", GetPage("AddYield.aspx"), "__EVENTTARGET", "ddlmaterialgroup", "ddlmaterialgroup", "3").Html
        Assert.Equal({"-- เลือกหมวดวัตถุดิบ --"}, ItemsOf(html, "ddlmaterialdept"))
        ' Department 0 lists the materials of every department that have no setting yet.
        Assert.Equal({"M002 : Pork loin", "M003 : Chicken breast", "M004 : Lettuce", "M005 : Cabbage"}, ItemsOf(html, "ddlMaterial"))
    End Sub
End Class
