Imports System.Net

' The site starts, asks for sign-in, and opens the designer.
<Collection("Site")>
Public Class SiteTests
    Private ReadOnly Site As Site

    Public Sub New(ByVal site As Site)
        Me.Site = site
    End Sub

    <Fact>
    Public Sub DesignerOpensWithFormsPagesAndPreviewOfTheFirstForm()
        Dim designer As New Designer(Site)
        ' The seeded form, code 0001 named Sample, is the one selected in the form list.
        Assert.Matches("<option selected=""selected"" value=""0001"">Sample</option>", designer.Html)
        Assert.Matches("<input id=""rdolPage_0"" type=""radio"" name=""rdolPage"" value=""1"" checked=""checked""[^>]*/><label for=""rdolPage_0"">Page 1</label>", designer.Html)
        ' The preview renders the seeded group, then its question, then a text input.
        Assert.Matches("Sample group<input type='hidden' id='hdnChkGroup'.*Sample question<input type='hidden' id='hdnChkItem'.*<input type='text'", designer.Preview())
    End Sub

    <Fact>
    Public Sub WithoutSessionTheSignInComesFirstThenThePageAsked()
        ' Redirects are not followed, so each 302 and its Location can be checked. The cookie
        ' container keeps the session from sign-in for the final request.
        Dim client As New HttpClient(New HttpClientHandler With {.AllowAutoRedirect = False, .CookieContainer = New CookieContainer()}) With {.BaseAddress = New Uri(Site.BaseUrl)}
        Dim response As HttpResponseMessage = client.GetAsync("DynHTMLForm.aspx?Debug=False").Result
        Assert.Equal(HttpStatusCode.Found, response.StatusCode)
        Dim signIn As String = response.Headers.Location.ToString()
        ' The path and query that were asked for are URL-encoded into ReturnUrl.
        Assert.Equal("/Login.aspx?ReturnUrl=%2fDynHTMLForm.aspx%3fDebug%3dFalse", signIn)
        ' A user code made only of a space is refused with a message instead of a sign-in.
        Dim form As String = client.PostAsync(signIn, New FormUrlEncodedContent({New KeyValuePair(Of String, String)("UserCode", " ")})).Result.Content.ReadAsStringAsync().Result
        Assert.Contains("Please enter a user code", form)
        response = client.PostAsync(signIn, New FormUrlEncodedContent({New KeyValuePair(Of String, String)("UserCode", "U02")})).Result
        ' A valid code redirects back to the ReturnUrl target, unencoded.
        Assert.Equal("/DynHTMLForm.aspx?Debug=False", response.Headers.Location.ToString())
        ' The same client sends its session cookie, so this request now gets the designer page
        ' itself.
        Assert.Contains("Dynamic Form Creation", client.GetAsync(response.Headers.Location).Result.Content.ReadAsStringAsync().Result)
    End Sub
End Class
