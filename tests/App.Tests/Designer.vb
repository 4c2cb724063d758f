Imports System.Net
Imports System.Web

' One signed-in user on the designer page over HTTP: it keeps the session cookie and the last
' page, and posts the page back as a browser does, with its hidden fields (__VIEWSTATE,
' __EVENTVALIDATION), the values of its inputs, and the button or event target clicked.
Public Class Designer
    Public ReadOnly Client As HttpClient
    Public Html As String
    Private Url As String = "DynHTMLForm.aspx"

    Public Sub New(ByVal site As Site, Optional ByVal query As String = "")
        Client = New HttpClient(New HttpClientHandler With {.CookieContainer = New CookieContainer()}) With {.BaseAddress = New Uri(site.BaseUrl)}
        Dim signIn As HttpResponseMessage = Client.GetAsync(Url & query).Result
        Html = Client.PostAsync(signIn.RequestMessage.RequestUri, New FormUrlEncodedContent({New KeyValuePair(Of String, String)("UserCode", "U01")})).Result.Content.ReadAsStringAsync().Result
        Url &= query
    End Sub

    ' The names and values that the browser would post from the page, with the changes.
    Private Function Fields(ByVal changes As String()) As Dictionary(Of String, String)
        Dim result As New Dictionary(Of String, String)
        Dim checkboxes As New HashSet(Of String)
        For Each tag As Match In Regex.Matches(Html, "<input\b[^>]*>")
            Dim attrs As Dictionary(Of String, String) = Attributes(tag.Value)
            Dim type As String = If(attrs.GetValueOrDefault("type"), "text")
            If Not attrs.ContainsKey("name") OrElse {"submit", "image", "button"}.Contains(type) Then Continue For
            If type = "checkbox" Then checkboxes.Add(attrs("name"))
            If (type = "radio" OrElse type = "checkbox") AndAlso Not attrs.ContainsKey("checked") Then Continue For
            result(attrs("name")) = If(attrs.GetValueOrDefault("value"), If(type = "radio" OrElse type = "checkbox", "on", ""))
        Next
        For Each tag As Match In Regex.Matches(Html, "<select\b([^>]*)>(.*?)</select>", RegexOptions.Singleline)
            Dim options As MatchCollection = Regex.Matches(tag.Groups(2).Value, "<option\b[^>]*>")
            Dim chosen As Match = options.FirstOrDefault(Function(o) o.Value.Contains("selected"), options.FirstOrDefault())
            If chosen IsNot Nothing AndAlso tag.Groups(1).Value.Contains("name=") Then result(Attributes(tag.Value)("name")) = Attributes(chosen.Value)("value")
        Next
        For Each tag As Match In Regex.Matches(Html, "<textarea\b([^>]*name=[^>]*)>(.*?)</textarea>", RegexOptions.Singleline)
            result(Attributes(tag.Value)("name")) = HttpUtility.HtmlDecode(Regex.Replace(tag.Groups(2).Value, "^\r?\n", ""))
        Next
        For Each pair As String In changes
            Dim name As String = pair.Substring(0, pair.IndexOf("="c))
            If pair.EndsWith("=") AndAlso checkboxes.Contains(name) Then
                result.Remove(name)
            Else
                result(name) = pair.Substring(name.Length + 1)
            End If
        Next
        Return result
    End Function

    Private Shared Function Attributes(ByVal tag As String) As Dictionary(Of String, String)
        Dim result As New Dictionary(Of String, String)
        For Each attr As Match In Regex.Matches(Regex.Match(tag, "^<\w+([^>]*)>").Groups(1).Value, "([\w\-]+)(?:\s*=\s*(?:""([^""]*)""|'([^']*)'))?")
            result(attr.Groups(1).Value.ToLower()) = HttpUtility.HtmlDecode(attr.Groups(2).Value & attr.Groups(3).Value)
        Next
        Return result
    End Function

    ' Posts the page back with the values "name=value" set (an empty value clears a checkbox)
    ' and the button, image button or event target named by clicked.
    Public Function Post(ByVal clicked As String, ByVal ParamArray values As String()) As String
        Dim data As Dictionary(Of String, String) = Fields(values)
        Dim submit As Match = Regex.Match(Html, "<input type=""submit"" name=""" & Regex.Escape(clicked) & """[^>]*>")
        If Regex.IsMatch(Html, "<input type=""image"" name=""" & Regex.Escape(clicked) & """") Then
            data(clicked & ".x") = "5"
            data(clicked & ".y") = "5"
        ElseIf submit.Success Then
            data(clicked) = Attributes(submit.Value)("value")
        Else
            data("__EVENTTARGET") = clicked
        End If
        Dim response As HttpResponseMessage = Client.PostAsync(Url, New FormUrlEncodedContent(data)).Result
        Html = response.Content.ReadAsStringAsync().Result
        Assert.True(response.IsSuccessStatusCode, Html)
        Return Html
    End Function

    ' The preview of the selected page, as the repeater renders it, without the white space
    ' before each tag.
    Public Function Preview() As String
        Return Regex.Replace(Regex.Match(Html, "<div class=""divPreview"">(.*?)btnCreateTable", RegexOptions.Singleline).Groups(1).Value, "\s+<", "<")
    End Function

    Public Function Warned(ByVal text As String) As Boolean
        Return Html.Contains("ShowError('Warning','" & text & "')")
    End Function

    Public Function GroupCode(ByVal name As String) As String
        Return Regex.Match(Html, ">\s*" & Regex.Escape(name) & " <input type='hidden' id='hdnChkGroup' value='(\w+)'").Groups(1).Value
    End Function

    Public Function ItemCode(ByVal desc As String) As String
        Return Regex.Match(Html, ">" & Regex.Escape(desc) & "<input type='hidden' id='hdnChkItem' value='(\w+)'").Groups(1).Value
    End Function

    ' The value that the browser would post for the field name, Nothing when it posts none.
    Public Function Value(ByVal name As String) As String
        Return Fields({}).GetValueOrDefault(name)
    End Function

    ' Adds a form through its dialog and chooses it in the forms list; returns its code.
    Public Function NewForm(ByVal name As String) As String
        Post("btnAddChecklist")
        Post("btnFormAdd", "txtFormName=" & name)
        Dim code As String = Regex.Match(Html, "<option[^>]*value=""(\w+)"">" & Regex.Escape(name) & "</option>").Groups(1).Value
        Post("ddlChklMaster", "ddlChklMaster=" & code)
        Return code
    End Function

    ' Adds a group to the selected page: at the top through the Add Group link, or under the
    ' group named parent through its Add Sub Group button.
    Public Sub AddGroup(ByVal name As String, Optional ByVal parent As String = Nothing)
        If parent Is Nothing Then
            Post(Regex.Match(Html, "__doPostBack\(&#39;(repChecklist\$ctl\d+\$lnkBtnAddGroup)&#39;").Groups(1).Value)
        Else
            Post("imgbtnAddGroup", "hdnGroupCode=" & GroupCode(parent), "hdnItemCode=")
        End If
        Post("btnGroupAdd", "txtChklGroup=" & name)
    End Sub

    ' Opens the question dialog of the group named group and saves a question with the values.
    Public Sub AddQuestion(ByVal group As String, ByVal desc As String, ByVal type As String, ByVal ParamArray values As String())
        Post("imgbtnAddItem", "hdnGroupCode=" & GroupCode(group), "hdnItemCode=")
        Post("btnAddItem", {"txtItemDesc=" & desc, "ddlControlType=" & type}.Concat(values).ToArray())
    End Sub
End Class
