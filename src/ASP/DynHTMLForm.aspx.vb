' Builds the whole control tree of a page for designing dynamic forms in code: a head with
' stylesheets, and a post-back form holding a ScriptManager, a progress message and one
' UpdatePanel. FrameworkInitialize points the page at a string resource that is read once per
' type, then __BuildControlTree calls the builder methods top-down. Each builder creates one
' control, stores it in the matching field, sets its properties and appends its children in render
' order. Static markup between controls comes either from inline literals or from consecutive
' slices of that resource. The UpdatePanel's template holds three popup panels that start
' unrendered, a hidden toolbar of image buttons and hidden fields, and the main entry area with a
' form selector, a page list and a repeater that writes each row's HTML.
Imports System.Web.Services
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls

Namespace ASP
''' <summary>
''' Derives from CheckListForm, and this class is not Partial, so the fields the builders assign
''' (ScriptManager1, txtItemDesc, repChecklist and the rest) are inherited from that base type. Each
''' builder writes its field before returning the control, so code that reads those fields sees the
''' instances that are actually in the tree.
''' </summary>
<System.Runtime.CompilerServices.CompilerGlobalScope()> _
Public Class dynhtmlform_aspx
    Inherits Global.CheckListForm

    ''' <summary>
    ''' Set to True at the end of the first constructor call, so the resource text and the
    ''' dependency list are built once for the type and reused by every later instance.
    ''' </summary>
    Private Shared __initialized As Boolean

    ''' <summary>
    ''' Holds the page's static markup text. The builders cut literal controls out of it by offset
    ''' and length through CreateResourceBasedLiteralControl, after FrameworkInitialize has handed
    ''' it to the page.
    ''' </summary>
    Private Shared __stringResource As Object

    ''' <summary>
    ''' Wrapped list of the markup file and its code file, attached to every instance in
    ''' FrameworkInitialize so that both files are tracked as dependencies of this page.
    ''' </summary>
    Private Shared __fileDependencies As Object

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.New()
        ' Set before anything else so that relative URLs on controls, such as css/EMRStyle.css and
        ' img/Tool-Edit.png, resolve against the folder of ~/DynHTMLForm.aspx when they are
        ' rendered.
        Me.AppRelativeVirtualPath = "~/DynHTMLForm.aspx"
        ' The test is on a shared field, so the resource read and the dependency list happen once
        ' per type, not once per request.
        If (dynhtmlform_aspx.__initialized = False) Then
            dynhtmlform_aspx.__stringResource = Me.ReadStringResource()
            ' New String(1) gives a two-element array because 1 is the upper bound, which fits
            ' exactly the markup path and the code path.
            Dim dependencies() As String = New String(1) {}
            dependencies(0) = "~/DynHTMLForm.aspx"
            dependencies(1) = "~/DynHTMLForm.aspx.vb"
            dynhtmlform_aspx.__fileDependencies = Me.GetWrappedFileDependencies(dependencies)
            dynhtmlform_aspx.__initialized = True
        End If
        ' ScriptTimeout is in seconds, so 30,000,000 is about 347 days. Long server work therefore
        ' runs without the request being cut off. The value is set on every construction, outside
        ' the once-only block above.
        Server.ScriptTimeout = 30000000
    End Sub

    Protected Overrides ReadOnly Property SupportAutoEvents() As Boolean
        Get
            ' Returning False turns off name-based wiring of page events, so a method named
            ' Page_Load is not hooked up by convention. Handlers must be attached explicitly, for
            ' example with Handles clauses.
            Return False
        End Get
    End Property

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control3() As System.Web.UI.HtmlControls.HtmlTitle
        Dim __ctrl As New System.Web.UI.HtmlControls.HtmlTitle()
        Dim __parser As System.Web.UI.IParserAccessor = __ctrl
        ' The title holds a single literal with the same heading text that lblReportTitle shows in
        ' the body.
        __parser.AddParsedSubObject(New System.Web.UI.LiteralControl("Dynamic Form Creation"))
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control4() As System.Web.UI.HtmlControls.HtmlMeta
        Dim __ctrl As New System.Web.UI.HtmlControls.HtmlMeta()
        CType(__ctrl, System.Web.UI.IAttributeAccessor).SetAttribute("http-equiv", "Content-Type")
        ' Together with the http-equiv attribute above, this tells the browser to read the page as
        ' UTF-8.
        __ctrl.Content = "text/html; charset=utf-8"
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control5() As System.Web.UI.HtmlControls.HtmlLink
        Dim __ctrl As New System.Web.UI.HtmlControls.HtmlLink()
        ' A relative href that is resolved against the page's folder. The stylesheets are appended
        ' in head order, so a later sheet overrides earlier rules of equal specificity.
        __ctrl.Href = "css/EMRStyle.css"
        CType(__ctrl, System.Web.UI.IAttributeAccessor).SetAttribute("rel", "stylesheet")
        CType(__ctrl, System.Web.UI.IAttributeAccessor).SetAttribute("type", "text/css")
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control6() As System.Web.UI.HtmlControls.HtmlLink
        Dim __ctrl As New System.Web.UI.HtmlControls.HtmlLink()
        __ctrl.Href = "css/EMRPatientRecord.css"
        CType(__ctrl, System.Web.UI.IAttributeAccessor).SetAttribute("rel", "stylesheet")
        CType(__ctrl, System.Web.UI.IAttributeAccessor).SetAttribute("type", "text/css")
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control7() As System.Web.UI.HtmlControls.HtmlLink
        Dim __ctrl As New System.Web.UI.HtmlControls.HtmlLink()
        ' Goes up one folder to a CSS directory, unlike the other three stylesheets, which sit in
        ' a css folder beside the page.
        __ctrl.Href = "../CSS/jquery.datetimepicker.css"
        CType(__ctrl, System.Web.UI.IAttributeAccessor).SetAttribute("rel", "stylesheet")
        CType(__ctrl, System.Web.UI.IAttributeAccessor).SetAttribute("type", "text/css")
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control8() As System.Web.UI.HtmlControls.HtmlLink
        Dim __ctrl As New System.Web.UI.HtmlControls.HtmlLink()
        __ctrl.Href = "css/StyleForms.css"
        CType(__ctrl, System.Web.UI.IAttributeAccessor).SetAttribute("type", "text/css")
        CType(__ctrl, System.Web.UI.IAttributeAccessor).SetAttribute("rel", "stylesheet")
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control2() As System.Web.UI.HtmlControls.HtmlHead
        ' The head is built with its tag name. Children are added in the exact order they render:
        ' title, meta, two stylesheets, a resource slice, two more stylesheets and a second slice.
        Dim __ctrl As New System.Web.UI.HtmlControls.HtmlHead("head")
        Dim title As System.Web.UI.HtmlControls.HtmlTitle = Me.__BuildControl__control3()
        Dim meta As System.Web.UI.HtmlControls.HtmlMeta
        Dim styleLink As System.Web.UI.HtmlControls.HtmlLink
        Dim recordLink As System.Web.UI.HtmlControls.HtmlLink
        Dim pickerLink As System.Web.UI.HtmlControls.HtmlLink
        Dim formsLink As System.Web.UI.HtmlControls.HtmlLink
        Dim __parser As System.Web.UI.IParserAccessor = __ctrl
        __parser.AddParsedSubObject(title)
        meta = Me.__BuildControl__control4()
        __parser.AddParsedSubObject(meta)
        styleLink = Me.__BuildControl__control5()
        __parser.AddParsedSubObject(styleLink)
        recordLink = Me.__BuildControl__control6()
        __parser.AddParsedSubObject(recordLink)
        ' Resource slices are contiguous across the whole page. This one covers offsets 0 to 527.
        ' The next starts at 527 and runs 11803 characters to 12330, which is where the first
        ' DivChecklistItem slice begins. Changing any slice's length means shifting every later
        ' offset.
        __parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(0, 527, True))
        pickerLink = Me.__BuildControl__control7()
        __parser.AddParsedSubObject(pickerLink)
        formsLink = Me.__BuildControl__control8()
        __parser.AddParsedSubObject(formsLink)
        __parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(527, 11803, True))
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlScriptManager1() As System.Web.UI.ScriptManager
        ' The form builder appends this ScriptManager before the UpdateProgress and UpdatePanel,
        ' because partial-page postbacks need it to appear ahead of the controls that depend on
        ' it.
        Dim __ctrl As New System.Web.UI.ScriptManager()
        Me.ScriptManager1 = __ctrl
        __ctrl.ID = "ScriptManager1"
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControl__control9(ByVal __ctrl As System.Web.UI.Control)
        Dim __parser As System.Web.UI.IParserAccessor = __ctrl
        ' Progress template content: one div with the waiting text. It is shown only while an
        ' asynchronous postback is in progress.
        __parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & "                <div class=""divLoadStatus"">" & vbCrLf & "                    Processing.. Please Wait...</div>" & vbCrLf & "            "))
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlUpdateProgress1() As System.Web.UI.UpdateProgress
        Dim __ctrl As New System.Web.UI.UpdateProgress()
        Me.UpdateProgress1 = __ctrl
        ' No AssociatedUpdatePanelID is set, so the message appears during any asynchronous
        ' postback on the page. The template method runs each time the control instantiates its
        ' template.
        __ctrl.ProgressTemplate = New System.Web.UI.CompiledTemplateBuilder(New System.Web.UI.BuildTemplateMethod(AddressOf Me.__BuildControl__control9))
        __ctrl.ID = "UpdateProgress1"
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControltxtItemDesc() As CKEditor.NET.CKEditorControl
        Dim __ctrl As New CKEditor.NET.CKEditorControl()
        Me.txtItemDesc = __ctrl
        ' The skin is applied first, so the explicit ID, Text, Height and BasePath set after it
        ' win over any theme values.
        CType(__ctrl, System.Web.UI.Control).ApplyStyleSheetSkin(Me)
        CType(__ctrl, System.Web.UI.Control).ID = "txtItemDesc"
        ' Starts holding a single period, whereas txtCustomData starts empty.
        __ctrl.Text = "."
        __ctrl.Height = New System.Web.UI.WebControls.Unit(150.0R, System.Web.UI.WebControls.UnitType.Pixel)
        ' App-relative folder from which the editor's scripts are served. Both editors on the page
        ' use the same folder.
        __ctrl.BasePath = "~/ckeditor"
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControltxtOrder() As System.Web.UI.HtmlControls.HtmlInputText
        Dim __ctrl As New System.Web.UI.HtmlControls.HtmlInputText()
        Me.txtOrder = __ctrl
        CType(__ctrl, System.Web.UI.IAttributeAccessor).SetAttribute("type", "text")
        __ctrl.ID = "txtOrder"
        ' Allows at most two characters. For example, an order of 99 can be typed but 100 cannot.
        __ctrl.MaxLength = 2
        CType(__ctrl, System.Web.UI.IAttributeAccessor).SetAttribute("style", "width: 40px")
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control12() As System.Web.UI.WebControls.ListItem
        ' Each ListItem builder returns a fresh item. Text is what the user sees, and Value is
        ' what the server reads back after a postback.
        Dim __ctrl As New System.Web.UI.WebControls.ListItem()
        __ctrl.Text = "None"
        __ctrl.Value = "N"
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control13() As System.Web.UI.WebControls.ListItem
        Dim __ctrl As New System.Web.UI.WebControls.ListItem()
        __ctrl.Text = "Single Line Text Entry"
        __ctrl.Value = "T"
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control14() As System.Web.UI.WebControls.ListItem
        Dim __ctrl As New System.Web.UI.WebControls.ListItem()
        __ctrl.Text = "Multiple Line Text Entry"
        __ctrl.Value = "M"
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control15() As System.Web.UI.WebControls.ListItem
        Dim __ctrl As New System.Web.UI.WebControls.ListItem()
        __ctrl.Text = "Customized Text Entry"
        __ctrl.Value = "K"
        ' This is the only item marked Selected, so Customized Text Entry (value K) is the default
        ' answer type until view state or code changes it.
        __ctrl.Selected = True
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control16() As System.Web.UI.WebControls.ListItem
        Dim __ctrl As New System.Web.UI.WebControls.ListItem()
        __ctrl.Text = "Multiple Data Single Selection"
        __ctrl.Value = "R"
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control17() As System.Web.UI.WebControls.ListItem
        Dim __ctrl As New System.Web.UI.WebControls.ListItem()
        __ctrl.Text = "Multiple Data Multiple Selection"
        __ctrl.Value = "C"
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControl__control11(ByVal __ctrl As System.Web.UI.WebControls.ListItemCollection)
        Dim noneItem As System.Web.UI.WebControls.ListItem = Me.__BuildControl__control12()
        __ctrl.Add(noneItem)
        Dim singleLineItem As System.Web.UI.WebControls.ListItem = Me.__BuildControl__control13()
        __ctrl.Add(singleLineItem)
        Dim multiLineItem As System.Web.UI.WebControls.ListItem = Me.__BuildControl__control14()
        __ctrl.Add(multiLineItem)
        Dim customItem As System.Web.UI.WebControls.ListItem = Me.__BuildControl__control15()
        __ctrl.Add(customItem)
        Dim singleSelectionItem As System.Web.UI.WebControls.ListItem = Me.__BuildControl__control16()
        __ctrl.Add(singleSelectionItem)
        Dim multiSelectionItem As System.Web.UI.WebControls.ListItem = Me.__BuildControl__control17()
        __ctrl.Add(multiSelectionItem)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlddlControlType() As System.Web.UI.WebControls.DropDownList
        Dim __ctrl As New System.Web.UI.WebControls.DropDownList()
        Me.ddlControlType = __ctrl
        __ctrl.ApplyStyleSheetSkin(Me)
        __ctrl.ID = "ddlControlType"
        ' The title attribute gives the list a browser tooltip. The items are filled only after
        ' the ID is set.
        CType(__ctrl, System.Web.UI.IAttributeAccessor).SetAttribute("title", "Answer Type of the Item")
        Me.__BuildControl__control11(__ctrl.Items)
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControltxtCustomData() As CKEditor.NET.CKEditorControl
        Dim __ctrl As New CKEditor.NET.CKEditorControl()
        Me.txtCustomData = __ctrl
        CType(__ctrl, System.Web.UI.Control).ApplyStyleSheetSkin(Me)
        CType(__ctrl, System.Web.UI.Control).ID = "txtCustomData"
        ' Twice the height of the description editor: 300 pixels against 150.
        __ctrl.Height = New System.Web.UI.WebControls.Unit(300.0R, System.Web.UI.WebControls.UnitType.Pixel)
        __ctrl.BasePath = "~/ckeditor"
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControltxtMultipleData() As System.Web.UI.HtmlControls.HtmlTextArea
        Dim __ctrl As New System.Web.UI.HtmlControls.HtmlTextArea()
        Me.txtMultipleData = __ctrl
        __ctrl.ID = "txtMultipleData"
        CType(__ctrl, System.Web.UI.IAttributeAccessor).SetAttribute("style", "width: 90%;")
        ' HtmlTextArea has no MaxLength property, so the 1000-character limit is written as a raw
        ' maxlength attribute for the browser to apply.
        CType(__ctrl, System.Web.UI.IAttributeAccessor).SetAttribute("maxlength", "1000")
        __ctrl.Rows = 5
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlchkOtherReq() As System.Web.UI.HtmlControls.HtmlInputCheckBox
        ' Starts unchecked. In the markup it sits directly before txtOtherCaption, separated only
        ' by two non-breaking spaces.
        Dim __ctrl As New System.Web.UI.HtmlControls.HtmlInputCheckBox()
        Me.chkOtherReq = __ctrl
        CType(__ctrl, System.Web.UI.IAttributeAccessor).SetAttribute("type", "checkbox")
        __ctrl.ID = "chkOtherReq"
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControltxtOtherCaption() As System.Web.UI.HtmlControls.HtmlInputText
        Dim __ctrl As New System.Web.UI.HtmlControls.HtmlInputText()
        Me.txtOtherCaption = __ctrl
        CType(__ctrl, System.Web.UI.IAttributeAccessor).SetAttribute("type", "text")
        __ctrl.ID = "txtOtherCaption"
        ' Hidden by inline CSS rather than by Visible=False, so the box is still rendered and
        ' posted with the form and can be shown on the client without a postback.
        CType(__ctrl, System.Web.UI.IAttributeAccessor).SetAttribute("style", "display: none; width: 150px;")
        CType(__ctrl, System.Web.UI.IAttributeAccessor).SetAttribute("placeholder", "Other Caption")
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlchkActive() As System.Web.UI.HtmlControls.HtmlInputCheckBox
        Dim __ctrl As New System.Web.UI.HtmlControls.HtmlInputCheckBox()
        Me.chkActive = __ctrl
        CType(__ctrl, System.Web.UI.IAttributeAccessor).SetAttribute("type", "checkbox")
        __ctrl.ID = "chkActive"
        ' New entries default to active unless the box is cleared.
        __ctrl.Checked = True
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlbtnAddItem() As System.Web.UI.WebControls.Button
        Dim __ctrl As New System.Web.UI.WebControls.Button()
        Me.btnAddItem = __ctrl
        ' The three popup Save buttons use the default submit behaviour and the same text, so
        ' server code tells them apart only by ID.
        __ctrl.ApplyStyleSheetSkin(Me)
        __ctrl.ID = "btnAddItem"
        __ctrl.CssClass = "btnNormal"
        __ctrl.Text = "Save"
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlbtnDivClose() As System.Web.UI.WebControls.Button
        Dim __ctrl As New System.Web.UI.WebControls.Button()
        Me.btnDivClose = __ctrl
        __ctrl.ApplyStyleSheetSkin(Me)
        __ctrl.ID = "btnDivClose"
        __ctrl.CssClass = "btnNormal"
        __ctrl.Text = "Close"
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlDivChecklistItem() As System.Web.UI.HtmlControls.HtmlGenericControl
        Dim __ctrl As New System.Web.UI.HtmlControls.HtmlGenericControl("div")
        Me.DivChecklistItem = __ctrl
        ' Controls built inside the UpdatePanel's content template get this page as their
        ' TemplateControl, because they are created before they are attached under the page.
        __ctrl.TemplateControl = Me
        __ctrl.ID = "DivChecklistItem"
        ' Visible=False means neither the div nor anything inside it is rendered, although its
        ' child controls are still created and assigned to their fields. Server code must set
        ' Visible to True to show this popup.
        __ctrl.Visible = False
        CType(__ctrl, System.Web.UI.IAttributeAccessor).SetAttribute("class", "divList")
        ' The style value spans a line break, which CSS treats as whitespace, so width, overflow,
        ' height, top and left all still apply.
        CType(__ctrl, System.Web.UI.IAttributeAccessor).SetAttribute("style", "width: 98%;" & vbCrLf & "                    overflow: auto; height: 94%; top: 10px; left: 10px")
        Dim itemDesc As CKEditor.NET.CKEditorControl
        Dim divClose As System.Web.UI.WebControls.Button
        Dim order As System.Web.UI.HtmlControls.HtmlInputText
        Dim controlType As System.Web.UI.WebControls.DropDownList
        Dim customData As CKEditor.NET.CKEditorControl
        Dim multipleData As System.Web.UI.HtmlControls.HtmlTextArea
        Dim otherReq As System.Web.UI.HtmlControls.HtmlInputCheckBox
        Dim otherCaption As System.Web.UI.HtmlControls.HtmlInputText
        Dim active As System.Web.UI.HtmlControls.HtmlInputCheckBox
        Dim addItem As System.Web.UI.WebControls.Button
        Dim __parser As System.Web.UI.IParserAccessor = __ctrl
        ' Slices continue from 12330. The description editor, order box, type list, custom editor,
        ' multiple-data area, the Other checkbox and caption, and the active box sit between them
        ' in that order, and the last slice ends at 21560, where the group popup's slice begins.
        __parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(12330, 6216, True))
        itemDesc = Me.__BuildControltxtItemDesc()
        __parser.AddParsedSubObject(itemDesc)
        __parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(18546, 479, True))
        order = Me.__BuildControltxtOrder()
        __parser.AddParsedSubObject(order)
        __parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(19025, 519, True))
        controlType = Me.__BuildControlddlControlType()
        __parser.AddParsedSubObject(controlType)
        __parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(19544, 477, True))
        customData = Me.__BuildControltxtCustomData()
        __parser.AddParsedSubObject(customData)
        __parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(20021, 561, True))
        multipleData = Me.__BuildControltxtMultipleData()
        __parser.AddParsedSubObject(multipleData)
        __parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(20582, 521, True))
        otherReq = Me.__BuildControlchkOtherReq()
        __parser.AddParsedSubObject(otherReq)
        ' Two non-breaking spaces separate the checkbox from the caption box that follows it.
        __parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & "                                &nbsp;&nbsp;" & vbCrLf & "                                "))
        otherCaption = Me.__BuildControltxtOtherCaption()
        __parser.AddParsedSubObject(otherCaption)
        __parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(21103, 457, True))
        active = Me.__BuildControlchkActive()
        __parser.AddParsedSubObject(active)
        ' Closes the row holding the active box and opens a centred row for the Save and Close
        ' buttons.
        __parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & "                            </td>" & vbCrLf & "                        </tr>" & vbCrLf & "                        <tr>" & vbCrLf & "                            <td colspan=""3"" align=""center"">" & vbCrLf & "                                "))
        addItem = Me.__BuildControlbtnAddItem()
        __parser.AddParsedSubObject(addItem)
        __parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & "                                "))
        divClose = Me.__BuildControlbtnDivClose()
        __parser.AddParsedSubObject(divClose)
        __parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & "                            </td>" & vbCrLf & "                        </tr>" & vbCrLf & "                    </table>" & vbCrLf & "                "))
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControltxtChklGroup() As System.Web.UI.HtmlControls.HtmlInputText
        Dim __ctrl As New System.Web.UI.HtmlControls.HtmlInputText()
        Me.txtChklGroup = __ctrl
        CType(__ctrl, System.Web.UI.IAttributeAccessor).SetAttribute("type", "text")
        __ctrl.ID = "txtChklGroup"
        CType(__ctrl, System.Web.UI.IAttributeAccessor).SetAttribute("style", "width: 200px;")
        ' Limits the group name to 250 characters in the browser, the same limit used for
        ' txtFormName.
        __ctrl.MaxLength = 250
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlbtnGroupAdd() As System.Web.UI.WebControls.Button
        Dim __ctrl As New System.Web.UI.WebControls.Button()
        Me.btnGroupAdd = __ctrl
        __ctrl.ApplyStyleSheetSkin(Me)
        __ctrl.ID = "btnGroupAdd"
        __ctrl.CssClass = "btnNormal"
        __ctrl.Text = "Save"
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlbtnGroupClose() As System.Web.UI.WebControls.Button
        Dim __ctrl As New System.Web.UI.WebControls.Button()
        Me.btnGroupClose = __ctrl
        __ctrl.ApplyStyleSheetSkin(Me)
        __ctrl.ID = "btnGroupClose"
        __ctrl.CssClass = "btnNormal"
        __ctrl.Text = "Close"
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControldivChecklistGroup() As System.Web.UI.HtmlControls.HtmlGenericControl
        Dim __ctrl As New System.Web.UI.HtmlControls.HtmlGenericControl("div")
        Me.divChecklistGroup = __ctrl
        __ctrl.TemplateControl = Me
        __ctrl.ID = "divChecklistGroup"
        ' Starts unrendered like the other two popups, so server code must make it visible before
        ' it appears.
        __ctrl.Visible = False
        CType(__ctrl, System.Web.UI.IAttributeAccessor).SetAttribute("class", "divList")
        CType(__ctrl, System.Web.UI.IAttributeAccessor).SetAttribute("style", "width: 450px;" & vbCrLf & "                    top: 10%; left: 35%")
        Dim groupName As System.Web.UI.HtmlControls.HtmlInputText
        Dim groupAdd As System.Web.UI.WebControls.Button
        Dim groupClose As System.Web.UI.WebControls.Button
        Dim __parser As System.Web.UI.IParserAccessor = __ctrl
        ' Covers offsets 21560 to 22235 (675 characters). It comes before the group name box, and
        ' the rest of this panel uses inline literals.
        __parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(21560, 675, True))
        groupName = Me.__BuildControltxtChklGroup()
        __parser.AddParsedSubObject(groupName)
        __parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & "                            </td>" & vbCrLf & "                        </tr>" & vbCrLf & "                        <tr>" & vbCrLf & "                            <td colspan=""3"" align=""center"">" & vbCrLf & "                                "))
        groupAdd = Me.__BuildControlbtnGroupAdd()
        __parser.AddParsedSubObject(groupAdd)
        __parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & "                                "))
        groupClose = Me.__BuildControlbtnGroupClose()
        __parser.AddParsedSubObject(groupClose)
        __parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & "                            </td>" & vbCrLf & "                        </tr>" & vbCrLf & "                    </table>" & vbCrLf & "                "))
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControltxtFormName() As System.Web.UI.HtmlControls.HtmlInputText
        Dim __ctrl As New System.Web.UI.HtmlControls.HtmlInputText()
        Me.txtFormName = __ctrl
        CType(__ctrl, System.Web.UI.IAttributeAccessor).SetAttribute("type", "text")
        __ctrl.ID = "txtFormName"
        CType(__ctrl, System.Web.UI.IAttributeAccessor).SetAttribute("style", "width: 200px;")
        __ctrl.MaxLength = 250
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlOptOP() As System.Web.UI.HtmlControls.HtmlInputRadioButton
        Dim __ctrl As New System.Web.UI.HtmlControls.HtmlInputRadioButton()
        Me.OptOP = __ctrl
        CType(__ctrl, System.Web.UI.IAttributeAccessor).SetAttribute("type", "radio")
        ' All four radio buttons share the Name OptOP, so the browser lets only one of OP, IP,
        ' Both and Other be checked. Their IDs differ, so each button keeps its own field and
        ' Checked value.
        __ctrl.Name = "OptOP"
        __ctrl.ID = "OptOP"
        ' OP is the default choice. The other three start unchecked.
        __ctrl.Checked = True
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlOptIP() As System.Web.UI.HtmlControls.HtmlInputRadioButton
        Dim __ctrl As New System.Web.UI.HtmlControls.HtmlInputRadioButton()
        Me.OptIP = __ctrl
        CType(__ctrl, System.Web.UI.IAttributeAccessor).SetAttribute("type", "radio")
        __ctrl.Name = "OptOP"
        __ctrl.ID = "OptIP"
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlOptBT() As System.Web.UI.HtmlControls.HtmlInputRadioButton
        Dim __ctrl As New System.Web.UI.HtmlControls.HtmlInputRadioButton()
        Me.OptBT = __ctrl
        CType(__ctrl, System.Web.UI.IAttributeAccessor).SetAttribute("type", "radio")
        __ctrl.Name = "OptOP"
        __ctrl.ID = "OptBT"
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlOptOther() As System.Web.UI.HtmlControls.HtmlInputRadioButton
        Dim __ctrl As New System.Web.UI.HtmlControls.HtmlInputRadioButton()
        Me.OptOther = __ctrl
        CType(__ctrl, System.Web.UI.IAttributeAccessor).SetAttribute("type", "radio")
        __ctrl.Name = "OptOP"
        __ctrl.ID = "OptOther"
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlbtnFormAdd() As System.Web.UI.WebControls.Button
        Dim __ctrl As New System.Web.UI.WebControls.Button()
        Me.btnFormAdd = __ctrl
        __ctrl.ApplyStyleSheetSkin(Me)
        __ctrl.ID = "btnFormAdd"
        __ctrl.CssClass = "btnNormal"
        __ctrl.Text = "Save"
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlbtnFormClose() As System.Web.UI.WebControls.Button
        Dim __ctrl As New System.Web.UI.WebControls.Button()
        Me.btnFormClose = __ctrl
        __ctrl.ApplyStyleSheetSkin(Me)
        __ctrl.ID = "btnFormClose"
        __ctrl.CssClass = "btnNormal"
        __ctrl.Text = "Close"
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControldivChecklistMaster() As System.Web.UI.HtmlControls.HtmlGenericControl
        Dim __ctrl As New System.Web.UI.HtmlControls.HtmlGenericControl("div")
        Me.divChecklistMaster = __ctrl
        __ctrl.TemplateControl = Me
        __ctrl.ID = "divChecklistMaster"
        __ctrl.Visible = False
        CType(__ctrl, System.Web.UI.IAttributeAccessor).SetAttribute("class", "divList")
        ' Same width and placement as divChecklistGroup, so only one of the two popups should be
        ' visible at a time for both to be readable.
        CType(__ctrl, System.Web.UI.IAttributeAccessor).SetAttribute("style", "width: 450px;" & vbCrLf & "                    top: 10%; left: 35%")
        Dim formName As System.Web.UI.HtmlControls.HtmlInputText
        Dim optionOP As System.Web.UI.HtmlControls.HtmlInputRadioButton
        Dim optionIP As System.Web.UI.HtmlControls.HtmlInputRadioButton
        Dim optionBoth As System.Web.UI.HtmlControls.HtmlInputRadioButton
        Dim optionOther As System.Web.UI.HtmlControls.HtmlInputRadioButton
        Dim formAdd As System.Web.UI.WebControls.Button
        Dim formClose As System.Web.UI.WebControls.Button
        Dim __parser As System.Web.UI.IParserAccessor = __ctrl
        ' Slices 22235–22925 and 22925–23411 surround the form name box. The labels between the
        ' radio buttons are inline literals, and slice 23411–23696 comes just before the Save and
        ' Close buttons.
        __parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(22235, 690, True))
        formName = Me.__BuildControltxtFormName()
        __parser.AddParsedSubObject(formName)
        __parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(22925, 486, True))
        optionOP = Me.__BuildControlOptOP()
        __parser.AddParsedSubObject(optionOP)
        __parser.AddParsedSubObject(New System.Web.UI.LiteralControl("<label" & vbCrLf & "                                    style=""padding: 2px;"" for=""OptOP"">OP</label>" & vbCrLf & "                            </td>" & vbCrLf & "                            <td style=""width: 2%"">" & vbCrLf & "                                "))
        optionIP = Me.__BuildControlOptIP()
        __parser.AddParsedSubObject(optionIP)
        __parser.AddParsedSubObject(New System.Web.UI.LiteralControl("<label style=""padding: 2px;""" & vbCrLf & "                                    for=""OptIP"">IP</label>" & vbCrLf & "                            </td>" & vbCrLf & "                            " & vbCrLf & "                            <td style=""width: 2%"">" & vbCrLf & "                                "))
        optionBoth = Me.__BuildControlOptBT()
        __parser.AddParsedSubObject(optionBoth)
        __parser.AddParsedSubObject(New System.Web.UI.LiteralControl("<label style=""padding: 2px;""" & vbCrLf & "                                    for=""OptBT"">Both</label>" & vbCrLf & "                            </td>" & vbCrLf & "                            " & vbCrLf & "                            <td>" & vbCrLf & "                                "))
        optionOther = Me.__BuildControlOptOther()
        __parser.AddParsedSubObject(optionOther)
        __parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(23411, 285, True))
        formAdd = Me.__BuildControlbtnFormAdd()
        __parser.AddParsedSubObject(formAdd)
        __parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & "                                "))
        formClose = Me.__BuildControlbtnFormClose()
        __parser.AddParsedSubObject(formClose)
        __parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & "                            </td>" & vbCrLf & "                        </tr>" & vbCrLf & "                    </table>" & vbCrLf & "                "))
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlimgbtnEditGroup() As System.Web.UI.WebControls.ImageButton
        Dim __ctrl As New System.Web.UI.WebControls.ImageButton()
        Me.imgbtnEditGroup = __ctrl
        __ctrl.TemplateControl = Me
        __ctrl.ApplyStyleSheetSkin(Me)
        __ctrl.ID = "imgbtnEditGroup"
        ' A relative image path resolved against the page folder. The edit-group and edit-question
        ' buttons share this image, so they differ only by tooltip and ID.
        __ctrl.ImageUrl = "img/Tool-Edit.png"
        __ctrl.ToolTip = "Edit Group"
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlimgbtnDeleteGroup() As System.Web.UI.WebControls.ImageButton
        Dim __ctrl As New System.Web.UI.WebControls.ImageButton()
        Me.imgbtnDeleteGroup = __ctrl
        __ctrl.TemplateControl = Me
        __ctrl.ApplyStyleSheetSkin(Me)
        __ctrl.ID = "imgbtnDeleteGroup"
        __ctrl.ImageUrl = "img/Clear.png"
        ' The client function runs first, and a false result stops the browser from posting back.
        ' The server click therefore fires only after confirmation. The delete-question button
        ' uses the same guard.
        __ctrl.OnClientClick = "return deleteConfirm()"
        __ctrl.ToolTip = "Delete Group"
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlimgbtnAddGroup() As System.Web.UI.WebControls.ImageButton
        Dim __ctrl As New System.Web.UI.WebControls.ImageButton()
        Me.imgbtnAddGroup = __ctrl
        __ctrl.TemplateControl = Me
        __ctrl.ApplyStyleSheetSkin(Me)
        __ctrl.ID = "imgbtnAddGroup"
        __ctrl.ImageUrl = "img/AddMaster.png"
        __ctrl.ToolTip = "Add Sub Group"
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlimgbtnAddItem() As System.Web.UI.WebControls.ImageButton
        Dim __ctrl As New System.Web.UI.WebControls.ImageButton()
        Me.imgbtnAddItem = __ctrl
        __ctrl.TemplateControl = Me
        __ctrl.ApplyStyleSheetSkin(Me)
        __ctrl.ID = "imgbtnAddItem"
        __ctrl.ImageUrl = "img/Tool-Add.png"
        __ctrl.ToolTip = "Add Question"
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlimgbtnEditItem() As System.Web.UI.WebControls.ImageButton
        Dim __ctrl As New System.Web.UI.WebControls.ImageButton()
        Me.imgbtnEditItem = __ctrl
        __ctrl.TemplateControl = Me
        __ctrl.ApplyStyleSheetSkin(Me)
        __ctrl.ID = "imgbtnEditItem"
        __ctrl.ImageUrl = "img/Tool-Edit.png"
        __ctrl.ToolTip = "Edit Question"
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlimgbtnDeleteItem() As System.Web.UI.WebControls.ImageButton
        Dim __ctrl As New System.Web.UI.WebControls.ImageButton()
        Me.imgbtnDeleteItem = __ctrl
        __ctrl.TemplateControl = Me
        __ctrl.ApplyStyleSheetSkin(Me)
        __ctrl.ID = "imgbtnDeleteItem"
        __ctrl.ImageUrl = "img/Clear.png"
        __ctrl.OnClientClick = "return deleteConfirm()"
        __ctrl.ToolTip = "Delete Question"
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlhdnGroupCode() As System.Web.UI.HtmlControls.HtmlInputHidden
        Dim __ctrl As New System.Web.UI.HtmlControls.HtmlInputHidden()
        Me.hdnGroupCode = __ctrl
        __ctrl.TemplateControl = Me
        ' Hidden inputs inside the panel are posted with the whole form on every postback, partial
        ' ones included, so their Value survives between requests.
        CType(__ctrl, System.Web.UI.IAttributeAccessor).SetAttribute("type", "hidden")
        __ctrl.ID = "hdnGroupCode"
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlhdnItemCode() As System.Web.UI.HtmlControls.HtmlInputHidden
        Dim __ctrl As New System.Web.UI.HtmlControls.HtmlInputHidden()
        Me.hdnItemCode = __ctrl
        __ctrl.TemplateControl = Me
        CType(__ctrl, System.Web.UI.IAttributeAccessor).SetAttribute("type", "hidden")
        __ctrl.ID = "hdnItemCode"
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControllblReportTitle() As System.Web.UI.HtmlControls.HtmlGenericControl
        Dim __ctrl As New System.Web.UI.HtmlControls.HtmlGenericControl("label")
        Me.lblReportTitle = __ctrl
        __ctrl.ID = "lblReportTitle"
        CType(__ctrl, System.Web.UI.IAttributeAccessor).SetAttribute("style", "width: 730px;")
        Dim __parser As System.Web.UI.IParserAccessor = __ctrl
        ' Static heading text. No code in this class changes it.
        __parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & "                                        Dynamic Form Creation"))
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlddlChklMaster() As System.Web.UI.WebControls.DropDownList
        Dim __ctrl As New System.Web.UI.WebControls.DropDownList()
        Me.ddlChklMaster = __ctrl
        __ctrl.ApplyStyleSheetSkin(Me)
        __ctrl.ID = "ddlChklMaster"
        ' Changing the selection posts back at once. The list sits inside UpdatePanel1, whose
        ' ChildrenAsTriggers is true by default, so that postback is partial and refreshes only
        ' the panel.
        __ctrl.AutoPostBack = True
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlbtnAddChecklist() As System.Web.UI.WebControls.Button
        Dim __ctrl As New System.Web.UI.WebControls.Button()
        Me.btnAddChecklist = __ctrl
        __ctrl.ApplyStyleSheetSkin(Me)
        __ctrl.ID = "btnAddChecklist"
        __ctrl.Text = "Add Form"
        __ctrl.CssClass = "btnNormal"
        ' Set through the attribute accessor, so it goes into the Attributes collection and
        ' renders as the element's style attribute.
        CType(__ctrl, System.Web.UI.IAttributeAccessor).SetAttribute("Style", "width: 80px")
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlrdolPage() As System.Web.UI.WebControls.RadioButtonList
        Dim __ctrl As New System.Web.UI.WebControls.RadioButtonList()
        Me.rdolPage = __ctrl
        __ctrl.ApplyStyleSheetSkin(Me)
        __ctrl.ID = "rdolPage"
        ' No items are declared, so the list is empty until code fills it. A selection change
        ' posts back, just as ddlChklMaster does.
        __ctrl.AutoPostBack = True
        __ctrl.RepeatDirection = System.Web.UI.WebControls.RepeatDirection.Horizontal
        __ctrl.CssClass = "tblPage"
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlimgbtnAddPage() As System.Web.UI.WebControls.ImageButton
        Dim __ctrl As New System.Web.UI.WebControls.ImageButton()
        Me.imgbtnAddPage = __ctrl
        __ctrl.ApplyStyleSheetSkin(Me)
        __ctrl.ID = "imgbtnAddPage"
        __ctrl.ImageUrl = "img/AddMaster.png"
        __ctrl.ToolTip = "Add Page"
        CType(__ctrl, System.Web.UI.IAttributeAccessor).SetAttribute("Style", "border: 1px solid hsl(0, 0%, 83%); padding: 0px; margin-top: 6px;")
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControl__control18(ByVal __ctrl As System.Web.UI.Control)
        Dim __parser As System.Web.UI.IParserAccessor = __ctrl
        ' The header template holds only whitespace, so the repeater writes no header markup.
        __parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & "                                                                    "))
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control20() As System.Web.UI.DataBoundLiteralControl
        ' Two static strings and one bound slot. The output is static string 0, then the bound
        ' value, then static string 1.
        Dim __ctrl As New System.Web.UI.DataBoundLiteralControl(2, 1)
        __ctrl.TemplateControl = Me
        __ctrl.SetStaticString(0, vbCrLf & "                                                                        ")
        __ctrl.SetStaticString(1, vbCrLf & "                                                                    ")
        ' The bound value is computed when DataBind reaches this literal, once for each repeater
        ' item, by __DataBind__control20.
        AddHandler __ctrl.DataBinding, AddressOf Me.__DataBind__control20
        Return __ctrl
    End Function

    Public Sub __DataBind__control20(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim target As System.Web.UI.DataBoundLiteralControl = CType(sender, System.Web.UI.DataBoundLiteralControl)
        ' The binding container must be a RepeaterItem, or this cast throws InvalidCastException.
        Dim Container As System.Web.UI.WebControls.RepeaterItem = CType(target.BindingContainer, System.Web.UI.WebControls.RepeaterItem)
        ' Eval reads the shtml field of the current data item. Convert.ToString turns Nothing or
        ' DBNull into an empty string. The result is written as-is, so any HTML in the field
        ' renders as markup rather than as text.
        target.SetDataBoundString(0, System.Convert.ToString(Eval("shtml"), System.Globalization.CultureInfo.CurrentCulture))
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControl__control19(ByVal __ctrl As System.Web.UI.Control)
        ' Each item gets its own literal, so a data source of three rows produces three literals,
        ' each bound to its own row.
        Dim itemLiteral As System.Web.UI.DataBoundLiteralControl = Me.__BuildControl__control20()
        Dim __parser As System.Web.UI.IParserAccessor = __ctrl
        __parser.AddParsedSubObject(itemLiteral)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control22() As System.Web.UI.WebControls.LinkButton
        Dim __ctrl As New System.Web.UI.WebControls.LinkButton()
        __ctrl.TemplateControl = Me
        __ctrl.ApplyStyleSheetSkin(Me)
        ' No field holds this button. It exists only inside the footer the repeater creates and is
        ' reached through the repeater.
        __ctrl.ID = "lnkBtnAddGroup"
        __ctrl.Text = "Add Group"
        ' A click bubbles a command named AddGroup up to the repeater's ItemCommand event, where
        ' e.CommandName identifies it.
        __ctrl.CommandName = "AddGroup"
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControl__control21(ByVal __ctrl As System.Web.UI.Control)
        Dim addGroupLink As System.Web.UI.WebControls.LinkButton
        Dim __parser As System.Web.UI.IParserAccessor = __ctrl
        __parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & "                                                                        <div style=""padding: 10px;"">" & vbCrLf & "                                                                            "))
        addGroupLink = Me.__BuildControl__control22()
        __parser.AddParsedSubObject(addGroupLink)
        __parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & "                                                                        </div>" & vbCrLf & "                                                                    "))
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlrepChecklist() As System.Web.UI.WebControls.Repeater
        Dim __ctrl As New System.Web.UI.WebControls.Repeater()
        Me.repChecklist = __ctrl
        ' The repeater instantiates these templates as it builds its rows, so the header, item and
        ' footer methods run for each instance rather than once for the page.
        __ctrl.HeaderTemplate = New System.Web.UI.CompiledTemplateBuilder(New System.Web.UI.BuildTemplateMethod(AddressOf Me.__BuildControl__control18))
        __ctrl.ItemTemplate = New System.Web.UI.CompiledTemplateBuilder(New System.Web.UI.BuildTemplateMethod(AddressOf Me.__BuildControl__control19))
        __ctrl.FooterTemplate = New System.Web.UI.CompiledTemplateBuilder(New System.Web.UI.BuildTemplateMethod(AddressOf Me.__BuildControl__control21))
        __ctrl.ID = "repChecklist"
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlbtnClose() As System.Web.UI.WebControls.Button
        Dim __ctrl As New System.Web.UI.WebControls.Button()
        Me.btnClose = __ctrl
        __ctrl.ApplyStyleSheetSkin(Me)
        __ctrl.ID = "btnClose"
        __ctrl.Text = "Close"
        __ctrl.ToolTip = "Close"
        __ctrl.CssClass = "btnNormal"
        ' False renders a type=button input that posts back through script, so pressing Enter in a
        ' text box does not trigger Close.
        __ctrl.UseSubmitBehavior = False
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlhdnParentGroup() As System.Web.UI.HtmlControls.HtmlInputHidden
        Dim __ctrl As New System.Web.UI.HtmlControls.HtmlInputHidden()
        Me.hdnParentGroup = __ctrl
        CType(__ctrl, System.Web.UI.IAttributeAccessor).SetAttribute("type", "hidden")
        __ctrl.ID = "hdnParentGroup"
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControldivEntryForm() As System.Web.UI.HtmlControls.HtmlGenericControl
        Dim __ctrl As New System.Web.UI.HtmlControls.HtmlGenericControl("div")
        Me.divEntryForm = __ctrl
        __ctrl.TemplateControl = Me
        ' Unlike the three popups, this div does not set Visible to False, so the entry area
        ' always renders.
        __ctrl.ID = "divEntryForm"
        CType(__ctrl, System.Web.UI.IAttributeAccessor).SetAttribute("class", "divReportForm")
        CType(__ctrl, System.Web.UI.IAttributeAccessor).SetAttribute("style", "width: 100%;")
        Dim reportTitle As System.Web.UI.HtmlControls.HtmlGenericControl
        Dim checklistMaster As System.Web.UI.WebControls.DropDownList
        Dim addChecklist As System.Web.UI.WebControls.Button
        Dim pageList As System.Web.UI.WebControls.RadioButtonList
        Dim addPage As System.Web.UI.WebControls.ImageButton
        Dim checklistRepeater As System.Web.UI.WebControls.Repeater
        Dim closeButton As System.Web.UI.WebControls.Button
        Dim parentGroup As System.Web.UI.HtmlControls.HtmlInputHidden
        Dim __parser As System.Web.UI.IParserAccessor = __ctrl
        ' The entry-form slices run from 23696 to 27038, the highest offset used anywhere in this
        ' class. Their lengths are 273, 858, 440, 478, 841 and 452 characters, placed around the
        ' title, form selector, page list, add-page button, repeater, Close button and
        ' parent-group field.
        __parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(23696, 273, True))
        reportTitle = Me.__BuildControllblReportTitle()
        __parser.AddParsedSubObject(reportTitle)
        __parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(23969, 858, True))
        checklistMaster = Me.__BuildControlddlChklMaster()
        __parser.AddParsedSubObject(checklistMaster)
        __parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & "                                                            "))
        addChecklist = Me.__BuildControlbtnAddChecklist()
        __parser.AddParsedSubObject(addChecklist)
        __parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(24827, 440, True))
        pageList = Me.__BuildControlrdolPage()
        __parser.AddParsedSubObject(pageList)
        ' Opens a div hidden by display:none, so imgbtnAddPage is rendered and posted with the
        ' form but not shown.
        __parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & "                                                            </div>" & vbCrLf & "                                                            <div style=""display: none;"">" & vbCrLf & "                                                                "))
        addPage = Me.__BuildControlimgbtnAddPage()
        __parser.AddParsedSubObject(addPage)
        __parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(25267, 478, True))
        checklistRepeater = Me.__BuildControlrepChecklist()
        __parser.AddParsedSubObject(checklistRepeater)
        __parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(25745, 841, True))
        closeButton = Me.__BuildControlbtnClose()
        __parser.AddParsedSubObject(closeButton)
        __parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & "                                    "))
        ' Hidden field for the parent group. It lives in the entry form rather than in divLinks,
        ' and it is posted with every submit.
        parentGroup = Me.__BuildControlhdnParentGroup()
        __parser.AddParsedSubObject(parentGroup)
        __parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(26586, 452, True))
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControl__control10(ByVal __ctrl As System.Web.UI.Control)
        Dim checklistItem As System.Web.UI.HtmlControls.HtmlGenericControl
        Dim groupCode As System.Web.UI.HtmlControls.HtmlInputHidden
        Dim itemCode As System.Web.UI.HtmlControls.HtmlInputHidden
        Dim entryForm As System.Web.UI.HtmlControls.HtmlGenericControl
        Dim checklistGroup As System.Web.UI.HtmlControls.HtmlGenericControl
        Dim checklistMaster As System.Web.UI.HtmlControls.HtmlGenericControl
        Dim editGroup As System.Web.UI.WebControls.ImageButton
        Dim deleteGroup As System.Web.UI.WebControls.ImageButton
        Dim addGroup As System.Web.UI.WebControls.ImageButton
        Dim addItem As System.Web.UI.WebControls.ImageButton
        Dim editItem As System.Web.UI.WebControls.ImageButton
        Dim deleteItem As System.Web.UI.WebControls.ImageButton
        Dim __parser As System.Web.UI.IParserAccessor = __ctrl
        ' The content renders in this order: the item, group and form popups, then the divLinks
        ' toolbar, then the entry form.
        __parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & "                "))
        checklistItem = Me.__BuildControlDivChecklistItem()
        __parser.AddParsedSubObject(checklistItem)
        __parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & "                "))
        checklistGroup = Me.__BuildControldivChecklistGroup()
        __parser.AddParsedSubObject(checklistGroup)
        __parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & "                "))
        checklistMaster = Me.__BuildControldivChecklistMaster()
        __parser.AddParsedSubObject(checklistMaster)
        ' divLinks is plain markup, not a server control, hidden by display:none. The six image
        ' buttons and two hidden fields inside it are still rendered and posted.
        __parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & "                <div id=""divLinks"" class=""divList"" style=""display: none;"">" & vbCrLf & "                    "))
        editGroup = Me.__BuildControlimgbtnEditGroup()
        __parser.AddParsedSubObject(editGroup)
        __parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & "                    "))
        deleteGroup = Me.__BuildControlimgbtnDeleteGroup()
        __parser.AddParsedSubObject(deleteGroup)
        __parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & "                    "))
        addGroup = Me.__BuildControlimgbtnAddGroup()
        __parser.AddParsedSubObject(addGroup)
        __parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & "                    "))
        addItem = Me.__BuildControlimgbtnAddItem()
        __parser.AddParsedSubObject(addItem)
        __parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & "                    "))
        editItem = Me.__BuildControlimgbtnEditItem()
        __parser.AddParsedSubObject(editItem)
        __parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & "                    "))
        deleteItem = Me.__BuildControlimgbtnDeleteItem()
        __parser.AddParsedSubObject(deleteItem)
        __parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & "                    "))
        groupCode = Me.__BuildControlhdnGroupCode()
        __parser.AddParsedSubObject(groupCode)
        __parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & "                    "))
        itemCode = Me.__BuildControlhdnItemCode()
        __parser.AddParsedSubObject(itemCode)
        __parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & "                </div>" & vbCrLf & "                "))
        entryForm = Me.__BuildControldivEntryForm()
        __parser.AddParsedSubObject(entryForm)
        __parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & "            "))
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlUpdatePanel1() As System.Web.UI.UpdatePanel
        Dim __ctrl As New System.Web.UI.UpdatePanel()
        Me.UpdatePanel1 = __ctrl
        ' The content is created only when the panel instantiates this template, so fields such as
        ' DivChecklistItem and repChecklist stay Nothing until then.
        __ctrl.ContentTemplate = New System.Web.UI.CompiledTemplateBuilder(New System.Web.UI.BuildTemplateMethod(AddressOf Me.__BuildControl__control10))
        __ctrl.ID = "UpdatePanel1"
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlchecklistForm() As System.Web.UI.HtmlControls.HtmlForm
        Dim __ctrl As New System.Web.UI.HtmlControls.HtmlForm()
        Me.checklistForm = __ctrl
        __ctrl.ID = "checklistForm"
        ' Every button and AutoPostBack control on the page submits through this single post form.
        __ctrl.Method = "post"
        Dim scriptManager As System.Web.UI.ScriptManager
        Dim updateProgress As System.Web.UI.UpdateProgress
        Dim updatePanel As System.Web.UI.UpdatePanel
        Dim __parser As System.Web.UI.IParserAccessor = __ctrl
        __parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & "        "))
        scriptManager = Me.__BuildControlScriptManager1()
        __parser.AddParsedSubObject(scriptManager)
        ' The center tag opened here closes after the UpdatePanel, so the progress text and the
        ' whole panel are centred.
        __parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & "        <center>" & vbCrLf & "        "))
        updateProgress = Me.__BuildControlUpdateProgress1()
        __parser.AddParsedSubObject(updateProgress)
        __parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & "        "))
        updatePanel = Me.__BuildControlUpdatePanel1()
        __parser.AddParsedSubObject(updatePanel)
        __parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & "    </center>" & vbCrLf & "    "))
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControlTree(ByVal __ctrl As dynhtmlform_aspx)
        ' Runs before any control is created, so culture settings made there apply while the tree
        ' is built and later bound. The Eval conversion in __DataBind__control20 uses
        ' CurrentCulture.
        Me.InitializeCulture()
        Dim head As System.Web.UI.HtmlControls.HtmlHead
        Dim form As System.Web.UI.HtmlControls.HtmlForm
        Dim __parser As System.Web.UI.IParserAccessor = __ctrl
        ' Children are added to the page in render order: doctype and html open, head, body open,
        ' the form, then the closing tags. Any new top-level control must go between the right
        ' literals.
        __parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & "<!DOCTYPE HTML>" & vbCrLf & "<html>" & vbCrLf))
        head = Me.__BuildControl__control2()
        __parser.AddParsedSubObject(head)
        __parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & "<body>" & vbCrLf & "    "))
        form = Me.__BuildControlchecklistForm()
        __parser.AddParsedSubObject(form)
        __parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & "</body>" & vbCrLf & "</html>" & vbCrLf))
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub FrameworkInitialize()
        ' Base initialisation runs first. The resource pointer must be set before
        ' __BuildControlTree, because every CreateResourceBasedLiteralControl call reads from it.
        MyBase.FrameworkInitialize()
        Me.SetStringResourcePointer(dynhtmlform_aspx.__stringResource, 0)
        Me.__BuildControlTree(Me)
        ' Dependencies are attached after the tree is built, using the list shared across all
        ' instances.
        Me.AddWrappedFileDependencies(dynhtmlform_aspx.__fileDependencies)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Overrides Function GetTypeHashCode() As Integer
        ' A fixed value the framework uses to identify this page type's control layout, for
        ' example when checking view state. It is the same for every instance.
        Return -1429727074
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
        ' Passes the request straight to the base page, whose processing calls FrameworkInitialize
        ' and then runs the page life cycle.
        MyBase.ProcessRequest(context)
    End Sub
End Class
End Namespace
