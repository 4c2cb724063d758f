' Each action of the designer, posted back as the browser posts it, and the rules of the data
' layer below them.
<Collection("Site")>
Public Class DesignerTests
    ''' <summary>
    ''' The fixture of the Site collection, which xUnit gives to each test in it. The tests share
    ''' it, so each test creates its own form and scopes its SQL checks to that form's code.
    ''' </summary>
    Private ReadOnly Site As Site

    Public Sub New(ByVal site As Site)
        Me.Site = site
    End Sub

    ' A new form of its own for each test, chosen in the forms list.
    Private Function NewDesigner() As Designer
        Dim designer As New Designer(Site)
        ' An eight-hex-digit suffix from a new Guid keeps the form names of separate tests apart.
        designer.NewForm("Form " & Guid.NewGuid().ToString("N").Substring(0, 8))
        Return designer
    End Function

    Private Function Rows(ByVal sql As String) As String
        ' Fields of a row are joined with commas and rows with semicolons, so no rows give an
        ' empty string. The expected strings show a NULL as an empty field, and a value holding a
        ' comma, such as Yes,No, reads as two fields.
        Return String.Join(";", Site.Query("DynForm", sql).Select(Function(row) String.Join(",", row)))
    End Function

    Private Function Pages(ByVal designer As Designer) As String
        ' Each page radio's value, starred when checked: 1,2* means two pages with the second one
        ' selected.
        Return String.Join(",", Regex.Matches(designer.Html, "name=""rdolPage"" value=""(\d+)""( checked)?").Select(Function(m) m.Groups(1).Value & If(m.Groups(2).Success, "*", "")))
    End Function

    <Fact>
    Public Sub AddFormStoresItsTypeAndEmptyNameWarns()
        Dim designer As New Designer(Site)
        ' Taken before the attempt with an empty name, to show that the attempt stores nothing.
        Dim count As String = Rows("SELECT COUNT(*) FROM DD_DYN_FORM_MST")
        designer.Post("btnAddChecklist")
        Assert.Contains("id=""divChecklistMaster""", designer.Html)
        designer.Post("btnFormAdd", "txtFormName= ")
        Assert.True(designer.Warned("Please enter form name"))
        Assert.Equal(count, Rows("SELECT COUNT(*) FROM DD_DYN_FORM_MST"))
        ' Each pair holds the value posted for the form-type radios, which all share the name
        ' OptOP, and the code expected in CKL_TYPE.
        For Each typeOption As String() In {({"OptOP", "O"}), ({"OptIP", "I"}), ({"OptBT", "B"}), ({"OptOther", "T"})}
            Dim name As String = "Type " & typeOption(0) & Guid.NewGuid().ToString("N").Substring(0, 6)
            designer.Post("btnAddChecklist")
            designer.Post("btnFormAdd", "txtFormName=" & name, "OptOP=" & typeOption(0))
            Assert.Contains(">" & name & "</option>", designer.Html)
            ' U01 is the user code that Designer signs in with.
            Assert.Equal(typeOption(1) & ",U01", Rows("SELECT CKL_TYPE, CUSER FROM DD_DYN_FORM_MST WHERE CKL_NAME = '" & name & "'"))
            Assert.DoesNotContain("id=""divChecklistMaster""", designer.Html)
        Next
        designer.Post("btnAddChecklist")
        ' Closing the dialog with a name typed stores nothing.
        designer.Post("btnFormClose", "txtFormName=Unsaved")
        Assert.DoesNotContain("id=""divChecklistMaster""", designer.Html)
        Assert.Equal("0", Rows("SELECT COUNT(*) FROM DD_DYN_FORM_MST WHERE CKL_NAME = 'Unsaved'"))
    End Sub

    <Fact>
    Public Sub ChoosingAFormShowsItsPagesAndFirstPage()
        Dim designer As Designer = NewDesigner()
        Dim first As String = designer.Value("ddlChklMaster")
        designer.AddGroup("First form group")
        ' A second form, given a group and then a second page, so the two forms differ in both
        ' pages and groups.
        Dim second As String = designer.NewForm("Second " & first)
        designer.AddGroup("Second form group")
        designer.Post("imgbtnAddPage")
        ' Choosing the first form again shows its single page selected and only its own groups.
        designer.Post("ddlChklMaster", "ddlChklMaster=" & first)
        Assert.Equal("1*", Pages(designer))
        Assert.Contains("First form group", designer.Preview())
        Assert.DoesNotContain("Second form group", designer.Preview())
        designer.Post("ddlChklMaster", "ddlChklMaster=" & second)
        ' Page 1 is selected again, although page 2 was selected when this form was last shown.
        Assert.Equal("1*,2", Pages(designer))
        Assert.Contains("Second form group", designer.Preview())
    End Sub

    <Fact>
    Public Sub AddPageWaitsForAGroupOnTheLastPageThenAddsTheNext()
        Dim designer As Designer = NewDesigner()
        Dim code As String = designer.Value("ddlChklMaster")
        ' Page 1, the last page, has no group, so AddPages records nothing; not even page 1 gets a
        ' row, as the empty result below shows.
        designer.Post("imgbtnAddPage")
        Assert.True(designer.Warned("No items in last page.Please add items to last page"))
        Assert.Equal("1*", Pages(designer))
        Assert.Equal("", Rows("SELECT NPAGENO FROM DD_DYN_FORM_PAGE WHERE CK_CODE = '" & code & "'"))
        designer.AddGroup("On page one")
        ' With a group on page 1, pages 1 and 2 are recorded, and the new page 2 is selected with
        ' an empty preview.
        designer.Post("imgbtnAddPage")
        Assert.Equal("1,2*", Pages(designer))
        Assert.DoesNotContain("hdnChkGroup", designer.Preview())
        designer.Post("imgbtnAddPage")
        Assert.True(designer.Warned("No items in last page.Please add items to last page"))
        designer.AddGroup("On page two")
        ' INSERT OR IGNORE skips the existing rows of pages 1 and 2 and adds only page 3, with
        ' each page named Page n.
        designer.Post("imgbtnAddPage")
        Assert.Equal("1,2,3*", Pages(designer))
        Assert.Equal("1,Page 1;2,Page 2;3,Page 3", Rows("SELECT NPAGENO, CPAGENAME FROM DD_DYN_FORM_PAGE WHERE CK_CODE = '" & code & "' ORDER BY NPAGENO"))
        ' A fresh sign-in with its own cookies still lists all three pages, with page 1 selected,
        ' so the pages come from the database.
        designer = New Designer(Site)
        designer.Post("ddlChklMaster", "ddlChklMaster=" & code)
        Assert.Equal("1*,2,3", Pages(designer))
    End Sub

    <Fact>
    Public Sub ChoosingAPageShowsOnlyItsGroups()
        Dim designer As Designer = NewDesigner()
        Dim code As String = designer.Value("ddlChklMaster")
        designer.AddGroup("Page one group")
        designer.AddQuestion("Page one group", "Page one question", "T")
        designer.Post("imgbtnAddPage")
        designer.AddGroup("Page two group")
        ' rdolPage_0 is the first page radio, posted as the event target with the value 1.
        designer.Post("rdolPage_0", "rdolPage=1")
        Assert.Matches("Page one group.*Page one question", designer.Preview())
        Assert.DoesNotContain("Page two group", designer.Preview())
        designer.Post("rdolPage_1", "rdolPage=2")
        Assert.Contains("Page two group", designer.Preview())
        ' Page one matches both the group and its question, so neither of them shows on page two.
        Assert.DoesNotContain("Page one", designer.Preview())
    End Sub

    <Fact>
    Public Sub AddGroupAddsATopGroupToTheSelectedPageAndEmptyNameWarns()
        Dim designer As Designer = NewDesigner()
        Dim code As String = designer.Value("ddlChklMaster")
        ' The Add Group link's postback target is taken from the repeater's __doPostBack call,
        ' because its ctl number depends on the rendered rows.
        designer.Post(Regex.Match(designer.Html, "__doPostBack\(&#39;(repChecklist\$ctl\d+\$lnkBtnAddGroup)&#39;").Groups(1).Value)
        Assert.Contains("id=""divChecklistGroup""", designer.Html)
        ' A name of only a space counts as empty.
        designer.Post("btnGroupAdd", "txtChklGroup= ")
        Assert.True(designer.Warned("Please enter chechklist group name"))
        Assert.Equal("0", Rows("SELECT COUNT(*) FROM DD_DYN_FORM_GROUP WHERE CK_CODE = '" & code & "'"))
        designer.Post("btnGroupClose")
        Assert.DoesNotContain("id=""divChecklistGroup""", designer.Html)
        designer.AddGroup("Top group")
        Assert.DoesNotContain("id=""divChecklistGroup""", designer.Html)
        Assert.Matches("<li><span style='font-weight:bold;' id='spnHeader' >Top group<", designer.Preview())
        ' The empty second field is the NULL parent of a top group, and 1 is the page that was
        ' selected when the group was added.
        Assert.Equal("Top group,,1,U01", Rows("SELECT CKG_NAME, CPARENT_GROUP, NPAGENO, CUSER FROM DD_DYN_FORM_GROUP WHERE CK_CODE = '" & code & "'"))
    End Sub

    <Fact>
    Public Sub SubGroupLandsUnderItsParentOnThePageItWasAddedTo()
        Dim designer As Designer = NewDesigner()
        Dim code As String = designer.Value("ddlChklMaster")
        designer.AddGroup("Page one parent")
        ' The group on page one lets a second page be added and selected, so Parent and Child are
        ' both added on page 2.
        designer.Post("imgbtnAddPage")
        designer.AddGroup("Parent")
        designer.AddGroup("Child", "Parent")
        Assert.Matches("Parent<input[^>]*>.*<ul><li style='list-style-type:none;'><span [^>]*class='spnSubHeader'>Child<", designer.Preview())
        Dim parent As String = designer.GroupCode("Parent")
        ' The child records its parent's code and page 2, the page that was selected when it was
        ' added.
        Assert.Equal(parent & ",2", Rows("SELECT CPARENT_GROUP, NPAGENO FROM DD_DYN_FORM_GROUP WHERE CKG_NAME = 'Child' AND CK_CODE = '" & code & "'"))
    End Sub

    <Fact>
    Public Sub EditGroupRenamesItKeepingItsCodeAndQuestions()
        Dim designer As Designer = NewDesigner()
        Dim code As String = designer.Value("ddlChklMaster")
        designer.AddGroup("Old name")
        designer.AddQuestion("Old name", "Kept question", "T")
        Dim group As String = designer.GroupCode("Old name")
        ' The group's code goes in hdnGroupCode and hdnItemCode is posted empty, as with every
        ' group button in these tests.
        designer.Post("imgbtnEditGroup", "hdnGroupCode=" & group, "hdnItemCode=")
        Assert.Equal("Old name", designer.Value("txtChklGroup"))
        designer.Post("btnGroupAdd", "txtChklGroup=New name")
        ' The same code under the new name shows that the group was updated, not added.
        Assert.Equal(group, designer.GroupCode("New name"))
        Assert.Matches("New name<.*Kept question", designer.Preview())
        ' Exactly one group row remains for the form.
        Assert.Equal(group & ",New name", Rows("SELECT CKG_CODE, CKG_NAME FROM DD_DYN_FORM_GROUP WHERE CK_CODE = '" & code & "'"))
    End Sub

    <Fact>
    Public Sub DeleteGroupTakesItsSubGroupsAndQuestionsOnly()
        Dim designer As Designer = NewDesigner()
        Dim code As String = designer.Value("ddlChklMaster")
        designer.AddGroup("Doomed")
        designer.AddQuestion("Doomed", "Doomed question", "T")
        designer.AddGroup("Doomed child", "Doomed")
        designer.AddQuestion("Doomed child", "Doomed child question", "T")
        designer.AddGroup("Doomed grandchild", "Doomed child")
        designer.AddGroup("Survivor")
        designer.AddQuestion("Survivor", "Survivor question", "T")
        ' Deletes the top of a three-level chain of groups.
        designer.Post("imgbtnDeleteGroup", "hdnGroupCode=" & designer.GroupCode("Doomed"), "hdnItemCode=")
        Assert.DoesNotContain("Doomed", designer.Preview())
        Assert.Matches("Survivor<.*Survivor question", designer.Preview())
        Assert.Equal("Survivor", Rows("SELECT CKG_NAME FROM DD_DYN_FORM_GROUP WHERE CK_CODE = '" & code & "'"))
        ' Only Survivor's rows remain: the grandchild and the child's question went too, and
        ' nothing outside that subtree was removed.
        Assert.Equal("Survivor question", Rows("SELECT CKD_DESC FROM DD_DYN_FORM_DET WHERE CK_CODE = '" & code & "'"))
    End Sub

    <Fact>
    Public Sub AddQuestionStoresEachAnswerTypeAndRendersIt()
        Dim designer As Designer = NewDesigner()
        Dim code As String = designer.Value("ddlChklMaster")
        designer.AddGroup("Answers")
        designer.Post("imgbtnAddItem", "hdnGroupCode=" & designer.GroupCode("Answers"), "hdnItemCode=")
        Assert.Contains("id=""DivChecklistItem""", designer.Html)
        ' Closes the question dialog without saving.
        designer.Post("btnDivClose")
        Assert.DoesNotContain("id=""DivChecklistItem""", designer.Html)
        ' txtOrder sets CKD_ORDER, which orders both the rows read below and the questions in the
        ' preview.
        designer.AddQuestion("Answers", "None answer", "N", "txtOrder=1")
        designer.AddQuestion("Answers", "Line answer", "T", "txtOrder=2")
        designer.AddQuestion("Answers", "Lines answer", "M", "txtOrder=3")
        ' For type K the custom text is stored in CKD_COMBO_ENTRY and txtMultipleData is not, as
        ' the stored rows show.
        designer.AddQuestion("Answers", "Custom answer", "K", "txtOrder=4", "txtCustomData=<b>Bold</b> text", "txtMultipleData=ignored")
        designer.AddQuestion("Answers", "Single answer", "R", "txtOrder=5", "txtMultipleData=Yes,No", "chkOtherReq=on", "txtOtherCaption=Else")
        ' An empty value removes the checkbox from the post, so CKD_OTHER is N and no Other box is
        ' rendered.
        designer.AddQuestion("Answers", "Multiple answer", "C", "txtOrder=6", "txtMultipleData=Red,Blue", "chkOtherReq=", "txtOtherCaption=")
        Assert.DoesNotContain("id=""DivChecklistItem""", designer.Html)
        ' Rows joins fields with commas, so option lists such as Yes,No read as extra fields. The
        ' last field of each row is CKD_OTHER.
        Assert.Equal("None answer,N,,N;Line answer,T,,N;Lines answer,M,,N;Custom answer,K,<b>Bold</b> text,N;Single answer,R,Yes,No,Y;Multiple answer,C,Red,Blue,N",
                     Rows("SELECT CKD_DESC, CKD_CONTROL_TYPE, CKD_COMBO_ENTRY, CKD_OTHER FROM DD_DYN_FORM_DET WHERE CK_CODE = '" & code & "' ORDER BY CKD_ORDER"))
        Dim single_ As String = designer.ItemCode("Single answer"), multiple As String = designer.ItemCode("Multiple answer")
        ' Radios and checkboxes take ids made of rdo or chk, the item code and an index, and share
        ' one name per question.
        Assert.Matches("None answer<input[^>]*></div><div class='divAnswer'></div>.*" &
                       "Line answer<input[^>]*></div><div class='divAnswer'><input type='text' runat='server' /></div>.*" &
                       "Lines answer<input[^>]*></div><div class='divAnswer'><textarea .*" &
                       "Custom answer<input[^>]*></div><div class='divAnswer'><div class='divCkEditor' contenteditable='true' ><b>Bold</b> text</div>.*" &
                       "Single answer.*<input type='radio' id='rdo" & single_ & "0' name='rdo" & single_ & "' value='Yes'/>.*value='No'/>.*<label for='rdo" & single_ & "Other'>Else</label><input type='text' id='txt" & single_ & "Other' />.*" &
                       "Multiple answer.*<input type='checkbox' id='chk" & multiple & "0' name='chk" & multiple & "' value='Red'/>.*value='Blue'/>", designer.Preview())
        Assert.DoesNotContain("chk" & multiple & "Other", designer.Preview())
    End Sub

    <Fact>
    Public Sub AddQuestionWarnsAndStoresNothingWithoutDescriptionOptionsOrOtherCaption()
        Dim designer As Designer = NewDesigner()
        Dim code As String = designer.Value("ddlChklMaster")
        designer.AddGroup("Checked")
        ' A description of only a space warns as empty.
        designer.AddQuestion("Checked", " ", "T")
        Assert.True(designer.Warned("Please enter description"))
        ' The dialog stays open after a warning, so btnAddItem can be posted again directly.
        designer.Post("btnAddItem", "txtItemDesc=Choice", "ddlControlType=R", "txtMultipleData= ")
        Assert.True(designer.Warned("Please enter options"))
        designer.Post("btnAddItem", "txtItemDesc=Choice", "ddlControlType=C", "txtMultipleData=a,b", "chkOtherReq=on", "txtOtherCaption= ")
        Assert.True(designer.Warned("Please enter other caption"))
        Assert.Contains("id=""DivChecklistItem""", designer.Html)
        ' None of the three attempts stored a question.
        Assert.Equal("0", Rows("SELECT COUNT(*) FROM DD_DYN_FORM_DET WHERE CK_CODE = '" & code & "'"))
    End Sub

    <Fact>
    Public Sub EditQuestionFillsTheDialogForItsTypeAndUpdatesIt()
        Dim designer As Designer = NewDesigner()
        Dim code As String = designer.Value("ddlChklMaster")
        designer.AddGroup("Edited")
        designer.AddQuestion("Edited", "Pick one", "R", "txtOrder=7", "txtMultipleData=Up,Down", "chkOtherReq=on", "txtOtherCaption=Sideways")
        designer.AddQuestion("Edited", "Free text", "K", "txtCustomData=<i>Draft</i>")
        designer.Post("imgbtnEditItem", "hdnGroupCode=" & designer.GroupCode("Edited"), "hdnItemCode=" & designer.ItemCode("Pick one"))
        ' The dialog is filled from the stored question: the checkbox posts on when checked, and
        ' the list posts the type code R.
        Assert.Equal({"Pick one", "7", "R", "Up,Down", "on", "Sideways"}, {"txtItemDesc", "txtOrder", "ddlControlType", "txtMultipleData", "chkOtherReq", "txtOtherCaption"}.Select(AddressOf designer.Value))
        ' Only the description and options change. The other fields post as the dialog filled
        ' them, so the order, the Other flag and the caption are kept.
        designer.Post("btnAddItem", "txtItemDesc=Pick another", "txtMultipleData=Left,Right")
        ' Ordered by CD_CODE, which is the order of insertion; the empty last field is the caption
        ' of Free text.
        Assert.Equal("Pick another,R,Left,Right,Y,Sideways;Free text,K,<i>Draft</i>,N,", Rows("SELECT CKD_DESC, CKD_CONTROL_TYPE, CKD_COMBO_ENTRY, CKD_OTHER, CKD_OTHERCAPTION FROM DD_DYN_FORM_DET WHERE CK_CODE = '" & code & "' ORDER BY CD_CODE"))
        designer.Post("imgbtnEditItem", "hdnGroupCode=" & designer.GroupCode("Edited"), "hdnItemCode=" & designer.ItemCode("Free text"))
        ' Value HTML-decodes the text area, so the markup comes back as it was typed.
        Assert.Equal("<i>Draft</i>", designer.Value("txtCustomData"))
        ' For type K, the page's script shows the editor row.
        Assert.Contains("$('#trCkEditor').show();", designer.Html)
    End Sub

    <Fact>
    Public Sub DeleteQuestionRemovesOnlyIt()
        Dim designer As Designer = NewDesigner()
        Dim code As String = designer.Value("ddlChklMaster")
        designer.AddGroup("Held")
        designer.AddQuestion("Held", "Going", "T")
        designer.AddQuestion("Held", "Staying", "T")
        designer.Post("imgbtnDeleteItem", "hdnGroupCode=" & designer.GroupCode("Held"), "hdnItemCode=" & designer.ItemCode("Going"))
        Assert.DoesNotContain("Going", designer.Preview())
        ' The group's other question remains.
        Assert.Equal("Staying", Rows("SELECT CKD_DESC FROM DD_DYN_FORM_DET WHERE CK_CODE = '" & code & "'"))
    End Sub

    <Fact>
    Public Sub PreviewNestsGroupsInTreeOrderAndSplitsQuotedOptions()
        Dim designer As Designer = NewDesigner()
        Dim code As String = designer.Value("ddlChklMaster")
        ' Empty top has no question, so LoadDyn gives one row for it and no question list is
        ' rendered.
        designer.AddGroup("Empty top")
        designer.AddGroup("Second top")
        ' Options are split at commas outside quotes, so the quoted a,b stays one option and keeps
        ' its quotes.
        designer.AddQuestion("Second top", "Top question", "C", "txtMultipleData=""a,b"",c", "chkOtherReq=on", "txtOtherCaption=More")
        designer.AddGroup("Sub one", "Second top")
        designer.AddQuestion("Sub one", "Sub question", "T")
        Dim item As String = designer.ItemCode("Top question")
        Dim preview As String = designer.Preview()
        ' Sub one's list follows Second top's questions inside Second top's item, after a hidden
        ' hdnSubGroup field.
        Assert.Matches("^<ul><li><span [^>]*>Empty top<input[^>]*/></span></li>" &
                       "<li><span [^>]*>Second top<input[^>]*/><input type='hidden' id='hdnSubGroup' value='0'/></span><ul><li [^>]*><div class='divQuestion'>Top question.*</div></li></ul>" &
                       "<ul><li style='list-style-type:none;'><span [^>]*>Sub one<input[^>]*/></span><ul><li [^>]*><div class='divQuestion'>Sub question.*</div></li></ul></li></li></ul><div ", preview)
        Assert.Matches("<input type='checkbox' id='chk" & item & "1' name='chk" & item & "' value='""a,b""'/>.*<input type='checkbox' id='chk" & item & "2' name='chk" & item & "' value='c'/>", preview)
        ' The asserts expect checkbox ids ending in 1 and 2 and no others, which makes two
        ' options.
        Assert.Equal(2, Regex.Matches(preview, "id='chk" & item & "\d'").Count)
        Assert.Contains("<label for='chk" & item & "Other'>More</label><input type='text' id='txt" & item & "Other' />", preview)
    End Sub
End Class
