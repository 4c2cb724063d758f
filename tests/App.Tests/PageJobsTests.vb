Imports System.Text

' The jobs of the page besides the designer's buttons: the form's data table, the debug log and
' the preview from another database.
<Collection("Site")>
Public Class PageJobsTests
    Private ReadOnly Site As Site

    Public Sub New(ByVal site As Site)
        Me.Site = site
    End Sub

    ''' <summary>
    ''' Posts the three lists as the paramData object of the CreatTable page method and returns the
    ''' raw response body. The arguments are spliced into the JSON as they are, so they must not
    ''' contain quotes or backslashes.
    ''' </summary>
    Private Function CreatTable(ByVal ids As String, ByVal types As String, ByVal name As String) As String
        Dim json As String = "{""paramData"":{""id"":""" & ids & """,""type"":""" & types & """,""name"":""" & name & """}}"
        Using client As New HttpClient()
            ' The .Result calls block until the response arrives; the body is the page method's
            ' JSON wrapper, such as {"d":true}.
            Return client.PostAsync(Site.BaseUrl & "DynHTMLForm.aspx/CreatTable", New StringContent(json, Encoding.UTF8, "application/json")).Result.Content.ReadAsStringAsync().Result
        End Using
    End Function

    Private Function TableColumns(ByVal table As String) As String
        Return String.Join(" ", Site.Query("DynForm", "SELECT name, type FROM pragma_table_info('" & table & "')").Select(Function(row) row(0) & ":" & row(1)))
    End Function

    <Fact>
    Public Sub CreatTableMakesTheFormTableOnceAndRefusesUnsafeNames()
        Assert.Equal("{""d"":true}", CreatTable(",rdo00010,chk00020,txt00020Other", ",radio,checkbox,text", "0001"))
        ' The table gets seven fixed columns first, then one column per id. Radio and checkbox map
        ' to char(1), and text maps to varchar2(3000).
        Assert.Equal("SLNO:number(10) CK_CODE:char(4) DO_CODE:char(4) ip_no:char(10) vsc_slno:char(10) pt_no:char(10) EDT_DATE:date " &
                     "rdo00010:char(1) chk00020:char(1) txt00020Other:varchar2(3000)", TableColumns("DYN0001"))
        ' Creating the same form name again returns false, and the exception is written to the
        ' log, which the next assertion checks.
        Assert.Equal("{""d"":false}", CreatTable(",rdo00010", ",radio", "0001"))
        Assert.Matches("(?s)Method : CreatTable , Exception: .*DYN0001 already exists", Site.LogText())
        Assert.Equal("{""d"":false}", CreatTable(",a", ",text", "X1; DROP TABLE DD_DYN_FORM_MST"))
        Assert.Equal("{""d"":false}", CreatTable(",a b,c", ",text,text", "Unsafe"))
        Assert.Equal("", TableColumns("DYNUnsafe"))
        Assert.Equal("{""d"":true}", CreatTable(",averyveryverylongcolumnname", ",text", "Long"))
        Assert.Equal("SLNO:number(10)", TableColumns("DYNLong").Split(" ")(0))
        Assert.EndsWith("averyveryverylo:varchar2(3000)", TableColumns("DYNLong"))
    End Sub

    <Fact>
    Public Sub DebugWritesEachPreviewRowToTheLog()
        ' Only log text written after this point is examined, because the fixture and every test
        ' share one log file.
        Dim before As Integer = Site.LogText().Length
        Dim designer As New Designer(Site)
        Assert.DoesNotContain("DynForm : ", Site.LogText().Substring(before))
        designer = New Designer(Site, "?Debug=True")
        Dim logged As String = Site.LogText().Substring(before)
        ' With Debug=True, exactly one entry appears, for the single preview row of the seeded
        ' form.
        Assert.Single(Regex.Matches(logged, "DynForm : "))
        Assert.Matches("^\d{4}-\d\d-\d\d \d\d:\d\d:\d\d DynForm : <ul><li> <span [^>]*>Sample group .*Sample question.*</ul>\r?\n$", logged)
    End Sub

    <Fact>
    Public Sub ConnShowsThePreviewFromTheNamedDatabase()
        ' Builds the Other database from the site's own schema script, then adds a group under
        ' form 0001 so that its preview differs from the default database's.
        Site.Query("Other", File.ReadAllText(Path.Combine(Site.Root, "App_Data", "DynForm.sql")) &
                   "INSERT INTO DD_DYN_FORM_GROUP (CKG_CODE, CK_CODE, CKG_NAME, NORDER, NPAGENO) VALUES ('0001', '0001', 'Group of the other database', 0, 1);")
        Dim designer As New Designer(Site, "?Conn=Other")
        Assert.Contains("Group of the other database", designer.Preview())
        ' "Sample group" exists only in DynForm, so its absence shows that Conn replaced the
        ' preview source rather than merging the two.
        Assert.DoesNotContain("Sample group", designer.Preview())
        ' Without Conn, the default database is still the one used.
        Assert.Contains("Sample group", New Designer(Site).Preview())
    End Sub
End Class
