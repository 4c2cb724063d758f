Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.Services
Imports CKEditor.NET
Imports System.Web.HttpContext
Imports System.IO
Imports System.Web
Imports System.Text

''' <summary>
''' An editor for dynamic checklist forms: the form drop-down picks a form, the page radio list
''' picks one of its pages, and the repeater shows that page's groups and items as nested HTML lists
''' that FillRepeater builds one data row at a time. The add, edit and delete handlers show or hide
''' the form, group and item panels, read the selected group and item codes from hidden fields, call
''' DynBLL and then refresh the display. The refresh order matters: FillChklMaster binds the forms,
''' FillPages reads the selected form to bind its pages, and FillRepeater reads both selections, so
''' the three always run in that sequence. Messages and client-side show/hide steps go to the
''' browser through RunScript. The shared web method CreatTable turns posted field ids and types
''' into column definitions for a per-form table, and it rejects any name that fails
''' IsSafeIdentifier.
''' </summary>
Public Class CheckListForm
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    Protected WithEvents ScriptManager1 As Global.System.Web.UI.ScriptManager
    Protected WithEvents UpdateProgress1 As Global.System.Web.UI.UpdateProgress
    Protected WithEvents txtItemDesc As Global.CKEditor.NET.CKEditorControl
    Protected WithEvents txtOrder As Global.System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents ddlControlType As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents txtCustomData As Global.CKEditor.NET.CKEditorControl
    Protected WithEvents txtMultipleData As Global.System.Web.UI.HtmlControls.HtmlTextArea
    Protected WithEvents chkOtherReq As Global.System.Web.UI.HtmlControls.HtmlInputCheckBox
    Protected WithEvents txtOtherCaption As Global.System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents chkActive As Global.System.Web.UI.HtmlControls.HtmlInputCheckBox
    Protected WithEvents btnAddItem As Global.System.Web.UI.WebControls.Button
    Protected WithEvents btnDivClose As Global.System.Web.UI.WebControls.Button
    Protected WithEvents DivChecklistItem As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents txtChklGroup As Global.System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents btnGroupAdd As Global.System.Web.UI.WebControls.Button
    Protected WithEvents btnGroupClose As Global.System.Web.UI.WebControls.Button
    Protected WithEvents divChecklistGroup As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents txtFormName As Global.System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents OptOP As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton
    Protected WithEvents OptIP As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton
    Protected WithEvents OptBT As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton
    Protected WithEvents OptOther As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton
    Protected WithEvents btnFormAdd As Global.System.Web.UI.WebControls.Button
    Protected WithEvents btnFormClose As Global.System.Web.UI.WebControls.Button
    Protected WithEvents divChecklistMaster As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents imgbtnEditGroup As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents imgbtnDeleteGroup As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents imgbtnAddGroup As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents imgbtnAddItem As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents imgbtnEditItem As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents imgbtnDeleteItem As Global.System.Web.UI.WebControls.ImageButton
    ''' <summary>
    ''' Holds the group code that the item save, group edit and group delete handlers act on;
    ''' repChecklist_ItemCommand sets it from the AddGroup command argument.
    ''' </summary>
    Protected WithEvents hdnGroupCode As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    ''' <summary>
    ''' Holds the item code that the edit, save and delete item handlers act on; btnAddItem_Click
    ''' clears it after each save.
    ''' </summary>
    Protected WithEvents hdnItemCode As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents lblReportTitle As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents ddlChklMaster As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents btnAddChecklist As Global.System.Web.UI.WebControls.Button
    Protected WithEvents rdolPage As Global.System.Web.UI.WebControls.RadioButtonList
    Protected WithEvents imgbtnAddPage As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents repChecklist As Global.System.Web.UI.WebControls.Repeater
    Protected WithEvents btnClose As Global.System.Web.UI.WebControls.Button
    ''' <summary>
    ''' Holds a parent group code while a subgroup is being added; btnGroupAdd_Click checks it to
    ''' choose between a child group and a group of its own.
    ''' </summary>
    Protected WithEvents hdnParentGroup As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents divEntryForm As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents UpdatePanel1 As Global.System.Web.UI.UpdatePanel
    Protected WithEvents checklistForm As Global.System.Web.UI.HtmlControls.HtmlForm

    Protected ReadOnly Property Profile() As System.Web.Profile.DefaultProfile
        Get
            Return CType(Context.Profile, System.Web.Profile.DefaultProfile)
        End Get
    End Property
    Protected ReadOnly Property ApplicationInstance() As ASP.global_asax
        Get
            Return CType(Context.ApplicationInstance, ASP.global_asax)
        End Get
    End Property
    '=================================================================
    ' Methods     : Page_Load
    ' Parameter   : Form Load
    ' Arguments   : ByVal sender As System.Object,ByVal e As System.EventArgs
    ' Description : On page load
    '-----------------------------------------------------------------
    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Binding runs only on the first request, because postbacks restore control state from
        ' view state and rebinding would reset the chosen form and page; the session check runs
        ' before any data is loaded.
        If Not IsPostBack Then
            Dim objComm As New GenFunction()
            objComm.CheckSession()
            FillChklMaster()
            FillPages()
            FillRepeater()
        End If
    End Sub

    '=================================================================
    ' Methods     : imgbtnAddPage_Click
    ' Parameter   : Add Page
    ' Arguments   : ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs Handles imgbtnAddPage.Click
    ' Description : Add pages entry in database
    '-----------------------------------------------------------------
    Protected Sub imgbtnAddPage_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles imgbtnAddPage.Click
        Dim objDynDAL As New Cylaza.Mediware.CAS.Domain.DynBLL()
        ' AddPages gets the form code and the current page count. An empty result while pages
        ' already exist is taken to mean that the last page has no items, so no new page is added
        ' to the list.
        Dim DT As DataTable = objDynDAL.AddPages(ddlChklMaster.SelectedValue, rdolPage.Items.Count)
        ' With 2 pages and an empty result the warning is shown and the list keeps 2 pages; with 0
        ' pages an empty result still goes on to add Page 1.
        If DT.Rows.Count = 0 And rdolPage.Items.Count <> 0 Then
            RunScript("ShowError('Warning','No items in last page.Please add items to last page');")
            Exit Sub
        End If
        ' The new entry's text and value are both count + 1. For example, 2 existing pages give
        ' "Page 3" with value 3.
        rdolPage.Items.Add(New ListItem("Page " + (rdolPage.Items.Count + 1).ToString(), rdolPage.Items.Count + 1))
        rdolPage.Items(rdolPage.Items.Count - 1).Selected = True
        ' Selecting the new page's value makes FillRepeater load that page, which starts empty.
        rdolPage.SelectedValue = rdolPage.Items.Count
        FillRepeater()
    End Sub

    '=================================================================
    ' Methods     : repChecklist_ItemCommand
    ' Parameter   : Add new group or delete item
    ' Arguments   : repChecklist_ItemCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.RepeaterCommandEventArgs) Handles repChecklist.ItemCommand
    ' Description : Add group or delete the checklist item
    '-----------------------------------------------------------------
    Protected Sub repChecklist_ItemCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.RepeaterCommandEventArgs) Handles repChecklist.ItemCommand
        ' Only the AddGroup command is handled, and every other command name is ignored. The
        ' hidden code is cleared first so that a row with no argument does not keep the code from
        ' an earlier row.
        If e.CommandName = "AddGroup" Then
            divChecklistGroup.Visible = True
            hdnGroupCode.Value = ""
            If e.CommandArgument <> "" Then
                hdnGroupCode.Value = e.CommandArgument
            End If
            txtChklGroup.Focus()
        End If
    End Sub

    '=================================================================
    ' Methods     : btnAddChecklist_Click
    ' Parameter   : Add Checklist
    ' Arguments   : ByVal sender As Object, ByVal e As System.EventArgs
    ' Description : Show the div to add new checklist
    '-----------------------------------------------------------------
    Protected Sub btnAddChecklist_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAddChecklist.Click
        divChecklistMaster.Visible = True
        txtFormName.Focus()
    End Sub

    '=================================================================
    ' Methods     : imgbtnAddGroup_Click
    ' Parameter   : Add new group
    ' Arguments   : ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs
    ' Description : Show the div to add new group
    '-----------------------------------------------------------------
    Protected Sub imgbtnAddGroup_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles imgbtnAddGroup.Click
        divChecklistGroup.Visible = True
        ' Copying the selected group into hdnParentGroup makes the next btnGroupAdd_Click create a
        ' subgroup under it.
        hdnParentGroup.Value = hdnGroupCode.Value
        txtChklGroup.Focus()
    End Sub

    '=================================================================
    ' Methods     : imgbtnAddItem_Click
    ' Parameter   : Add new checklist item
    ' Arguments   : ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs
    ' Description : Show the div to add new checklist item
    '-----------------------------------------------------------------
    Protected Sub imgbtnAddItem_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles imgbtnAddItem.Click
        ' Resets the item panel to the defaults a new item needs: no description or order, the
        ' first control type, active, and no "other" option.
        txtItemDesc.Text = ""
        txtOrder.Value = ""
        ddlControlType.SelectedIndex = 0
        ' Hides the option and other-caption rows, which only radio and checkbox items use, so
        ' they stay hidden until the client script shows them again.
        RunScript("$('#trOther').hide();$('#trMultipleData').hide();")
        txtMultipleData.Value = ""
        chkActive.Checked = True
        chkOtherReq.Checked = False
        txtOtherCaption.Value = ""
        DivChecklistItem.Visible = True
        txtItemDesc.Focus()
    End Sub

    '=================================================================
    ' Methods     : btnFormAdd_Click
    ' Parameter   : Add new form/checklist master
    ' Arguments   : ByVal sender As Object, ByVal e As System.EventArgs
    ' Description : Add new form/checklist master
    '-----------------------------------------------------------------
    Protected Sub btnFormAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnFormAdd.Click
        Dim objDynDAL As New Cylaza.Mediware.CAS.Domain.DynBLL()
        If txtFormName.Value.Trim() = "" Then
            RunScript("ShowError('Warning','Please enter form name');")
            Exit Sub
        End If
        ' The nested IIf checks the radio buttons in order and maps them to one letter: OptOP
        ' gives "O", OptIP gives "I", OptBT gives "B", and anything else, including OptOther or no
        ' choice, gives "T".
        objDynDAL.AddForm(txtFormName.Value.Trim(), Session.Item("UserCode"), CStr(IIf(OptOP.Checked, "O", IIf(OptIP.Checked, "I", IIf(OptBT.Checked, "B", "T")))))
        txtFormName.Value = ""
        divChecklistMaster.Visible = False
        ' Rebinds forms, then pages, then the repeater, so that the page list and the items follow
        ' the selection after the new form is added.
        FillChklMaster()
        FillPages()
        FillRepeater()
    End Sub

    '=================================================================
    ' Methods     : btnFormClose_Click
    ' Parameter   : Close Add form div
    ' Arguments   : ByVal sender As Object, ByVal e As System.EventArgs
    ' Description : Close Add form div
    '-----------------------------------------------------------------
    Protected Sub btnFormClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnFormClose.Click
        txtFormName.Value = ""
        divChecklistMaster.Visible = False
    End Sub

    '=================================================================
    ' Methods     : btnGroupAdd_Click
    ' Parameter   : Add a group
    ' Arguments   : ByVal sender As Object, ByVal e As System.EventArgs
    ' Description : Add a group in DD_DYN_FORM_GROUP
    '-----------------------------------------------------------------
    Protected Sub btnGroupAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnGroupAdd.Click
        Dim objDynDAL As New Cylaza.Mediware.CAS.Domain.DynBLL()
        Dim dtoDyn As New Cylaza.Mediware.CAS.Core.DynDto()
        If txtChklGroup.Value.Trim = "" Then
            txtChklGroup.Focus()
            RunScript("ShowError('Warning','Please enter chechklist group name');")
            Exit Sub
        End If
        dtoDyn.FormGroupName = txtChklGroup.Value.Trim()
        ' A set parent makes the new group a child of that code and leaves FormGroupCode unset.
        ' Otherwise hdnGroupCode, which is empty after an AddGroup command with no argument, is
        ' sent as the group's own code with an empty parent.
        If hdnParentGroup.Value.Trim() <> "" Then
            dtoDyn.parentGroupCode = hdnParentGroup.Value.Trim()
        Else
            dtoDyn.FormGroupCode = hdnGroupCode.Value.Trim()
            dtoDyn.parentGroupCode = String.Empty
        End If
        dtoDyn.FormCode = ddlChklMaster.SelectedValue
        ' The order is the number of repeater rows now shown, and FillRepeater binds one row per
        ' data row of the current page. For example, five rows shown give order 5.
        dtoDyn.FormGroupOrder = repChecklist.Items.Count
        dtoDyn.UserCode = Session.Item("UserCode")
        ' The group is tied to the page currently selected in the radio list.
        dtoDyn.PageNo = rdolPage.SelectedValue
        objDynDAL.AddGroup(dtoDyn)
        divChecklistGroup.Visible = False
        txtChklGroup.Value = ""
        ' Clearing the parent keeps the next group add from becoming a subgroup of the same group.
        hdnParentGroup.Value = String.Empty
        FillRepeater()
    End Sub

    '=================================================================
    ' Methods     : btnGroupClose_Click
    ' Parameter   : Close Add group  div
    ' Arguments   : ByVal sender As Object, ByVal e As System.EventArgs
    ' Description : Close Add group  div
    '-----------------------------------------------------------------
    Protected Sub btnGroupClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnGroupClose.Click
        txtChklGroup.Value = ""
        hdnParentGroup.Value = ""
        divChecklistGroup.Visible = False
    End Sub

    '=================================================================
    ' Methods     : btnAddItem_Click
    ' Parameter   : Add a item
    ' Arguments   : ByVal sender As Object, ByVal e As System.EventArgs
    ' Description : Add a item in DD_DYN_FORM_DET
    '-----------------------------------------------------------------
    Protected Sub btnAddItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAddItem.Click
        Dim objDynDAL As New Cylaza.Mediware.CAS.Domain.DynBLL()
        Dim dtoDyn As New Cylaza.Mediware.CAS.Core.DynDto()
        If txtItemDesc.Text.Trim = "" Then
            RunScript("ShowError('Warning','Please enter description');")
            txtItemDesc.Focus()
            Exit Sub
        End If
        ' Radio ("R") and checkbox ("C") items need an options list. An "other" caption is
        ' required only when the other option is checked.
        If ddlControlType.SelectedValue = "R" Or ddlControlType.SelectedValue = "C" Then
            If txtMultipleData.Value.Trim() = "" Then
                RunScript("ShowError('Warning','Please enter options');")
                txtMultipleData.Focus()
                Exit Sub
            End If
            If chkOtherReq.Checked = True And txtOtherCaption.Value.Trim() = "" Then
                RunScript("ShowError('Warning','Please enter other caption');")
                txtOtherCaption.Focus()
                Exit Sub
            End If
        End If
        dtoDyn.FormDetDesc = txtItemDesc.Text.Trim()
        ' Val reads leading digits and gives 0 for empty text. For example, "" gives 0 and "3a"
        ' gives 3.
        dtoDyn.FormDetOrder = Val(txtOrder.Value.Trim())
        dtoDyn.FormDetStatus = CStr(IIf(chkActive.Checked = True, "Y", "N"))
        dtoDyn.FormControlType = ddlControlType.SelectedValue
        dtoDyn.FormDetMultipleData = txtMultipleData.Value.Trim()
        ' For control type "K" the CKEditor HTML replaces the plain options text in the same
        ' field.
        If dtoDyn.FormControlType = "K" Then
            dtoDyn.FormDetMultipleData = txtCustomData.Text
        End If
        dtoDyn.FormDetOther = CStr(IIf(chkOtherReq.Checked = True, "Y", "N"))
        dtoDyn.FormDetOtherCaption = txtOtherCaption.Value.Trim()
        ' An empty item code goes with a new item, and a filled one carries the code of the item
        ' loaded by imgbtnEditItem_Click.
        dtoDyn.FormDetCode = hdnItemCode.Value.Trim()
        dtoDyn.FormCode = ddlChklMaster.SelectedValue
        ' The item is stored under the group code held in hdnGroupCode.
        dtoDyn.FormGroupCode = hdnGroupCode.Value
        dtoDyn.UserCode = Session.Item("UserCode")
        objDynDAL.AddItem(dtoDyn)
        ' Clears every field after the save so that the next add starts blank and does not reuse
        ' the saved item's code.
        hdnItemCode.Value = ""
        txtItemDesc.Text = ""
        txtOrder.Value = ""
        ddlControlType.SelectedIndex = 0
        RunScript("$('#trOther').hide();$('#trMultipleData').hide();")
        txtMultipleData.Value = ""
        chkActive.Checked = True
        chkOtherReq.Checked = False
        txtOtherCaption.Value = ""
        DivChecklistItem.Visible = False
        FillRepeater()
    End Sub

    '=================================================================
    ' Methods     : btnDivClose_Click
    ' Parameter   : Close Add item  div
    ' Arguments   : ByVal sender As Object, ByVal e As System.EventArgs() Handles btnDivClose.Click
    ' Description : Close Add Item  div
    '-----------------------------------------------------------------
    Protected Sub btnDivClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDivClose.Click
        DivChecklistItem.Visible = False
    End Sub

    '=================================================================
    ' Methods     : imgbtnEditGroup_Click
    ' Arguments   : ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs
    ' Description : Load the group name for editing
    '-----------------------------------------------------------------
    Protected Sub imgbtnEditGroup_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles imgbtnEditGroup.Click
        Dim objDynDAL As New Cylaza.Mediware.CAS.Domain.DynBLL()
        ' LoadFormGroup looks up the group name by group code within the selected form. The panel
        ' opens holding that name for editing.
        Dim sDesc As String = objDynDAL.LoadFormGroup(hdnGroupCode.Value, ddlChklMaster.SelectedValue)
        divChecklistGroup.Visible = True
        txtChklGroup.Value = sDesc
    End Sub

    '=================================================================
    ' Methods     : imgbtnDeleteGroup_Click
    ' Parameter   : Delete group
    ' Arguments   :ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs
    ' Description : Delete group
    '-----------------------------------------------------------------
    Protected Sub imgbtnDeleteGroup_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles imgbtnDeleteGroup.Click
        Dim objDynDAL As New Cylaza.Mediware.CAS.Domain.DynBLL()
        Dim dtoDyn As New Cylaza.Mediware.CAS.Core.DynDto()
        ' The group to delete is identified by the code in hdnGroupCode together with the selected
        ' form.
        dtoDyn.FormGroupCode = hdnGroupCode.Value.Trim()
        dtoDyn.FormCode = ddlChklMaster.SelectedValue
        objDynDAL.DeleteGroup(dtoDyn)
        FillRepeater()
    End Sub

    '=================================================================
    ' Methods     : imgbtnEditItem_Click
    ' Arguments   : ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs
    ' Description : Load the item for editing
    '-----------------------------------------------------------------
    Protected Sub imgbtnEditItem_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles imgbtnEditItem.Click
        Dim objDynDAL As New Cylaza.Mediware.CAS.Domain.DynBLL()
        ' Loads the item named by hdnItemCode within the selected form. If no row comes back, the
        ' panel stays hidden.
        Dim DT As DataTable = objDynDAL.LoadItem(ddlChklMaster.SelectedValue, hdnItemCode.Value.Trim())
        If DT.Rows.Count > 0 Then
            txtItemDesc.Text = DT.Rows(0).Item("CKD_DESC").ToString()
            txtOrder.Value = DT.Rows(0).Item("CKD_ORDER").ToString()
            ' Setting SelectedValue throws when the stored control type is not one of the
            ' drop-down's values, so every stored type must appear in the list.
            ddlControlType.SelectedValue = DT.Rows(0).Item("CKD_CONTROL_TYPE")
            ' Text ("T") and multi-line ("M") items need only description and order. "K" shows the
            ' editor row, and "R" or "C" shows the option and other-caption rows.
            If DT.Rows(0).Item("CKD_CONTROL_TYPE") <> "T" And DT.Rows(0).Item("CKD_CONTROL_TYPE") <> "M" Then
                If DT.Rows(0).Item("CKD_CONTROL_TYPE") = "K" Then
                    txtCustomData.Text = DT.Rows(0).Item("CKD_COMBO_ENTRY").ToString()
                    RunScript("$('#trOther').hide();$('#trMultipleData').hide();$('#trCkEditor').show();")
                End If
                If DT.Rows(0).Item("CKD_CONTROL_TYPE") = "R" Or DT.Rows(0).Item("CKD_CONTROL_TYPE") = "C" Then
                    RunScript("$('#trOther').show();$('#trMultipleData').show();$('#trCkEditor').hide();")
                    txtMultipleData.Value = DT.Rows(0).Item("CKD_COMBO_ENTRY").ToString()
                    ' The caption text box is shown and filled only when CKD_OTHER is "Y", and it
                    ' is cleared otherwise.
                    If DT.Rows(0).Item("CKD_OTHER") = "Y" Then
                        RunScript("$('#txtOtherCaption').show();")
                        chkOtherReq.Checked = True
                        txtOtherCaption.Value = DT.Rows(0).Item("CKD_OTHERCAPTION")
                    Else
                        RunScript("$('#txtOtherCaption').hide();")
                        chkOtherReq.Checked = False
                        txtOtherCaption.Value = ""
                    End If
                End If
            End If
            DivChecklistItem.Visible = True
        End If
    End Sub

    '=================================================================
    ' Methods     : imgbtnDeleteItem_Click
    ' Parameter   : Delete item
    ' Arguments   : ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs
    ' Description : Delete item from Dyn Form Det
    '-----------------------------------------------------------------
    Protected Sub imgbtnDeleteItem_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles imgbtnDeleteItem.Click
        Dim objDynDAL As New Cylaza.Mediware.CAS.Domain.DynBLL()
        Dim dtoDyn As New Cylaza.Mediware.CAS.Core.DynDto()
        dtoDyn.FormCode = ddlChklMaster.SelectedValue
        ' The item to delete is identified by the code in hdnItemCode together with the selected
        ' form.
        dtoDyn.FormDetCode = hdnItemCode.Value
        objDynDAL.DeleteItem(dtoDyn)
        FillRepeater()
    End Sub

    '=================================================================
    ' Methods     : ddlChklMaster_SelectedIndexChanged
    ' Parameter   : Select form
    ' Arguments   : ByVal sender As Object, ByVal e As System.EventArgs
    ' Description : On form change, fill pages and repeater
    '-----------------------------------------------------------------
    Protected Sub ddlChklMaster_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ddlChklMaster.SelectedIndexChanged
        ' After a form change, pages are rebound before the repeater, because FillRepeater reads
        ' the page selection that FillPages sets.
        FillPages()
        FillRepeater()
    End Sub

    '=================================================================
    ' Methods     : rdolPage_SelectedIndexChanged
    ' Parameter   :  Page Selected
    ' Arguments   : ByVal sender As Object, ByVal e As System.EventArgs
    ' Description : Load repeater for the selected page
    '-----------------------------------------------------------------

    Protected Sub rdolPage_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rdolPage.SelectedIndexChanged
        FillRepeater()
    End Sub

    '=================================================================
    ' Methods     : FillChklMaster
    ' Parameter   : Load checklist master
    ' Description : load data in combo DD_DYN_FORM_MST
    '-----------------------------------------------------------------
    Private Sub FillChklMaster()
        Dim objDynDAL As New Cylaza.Mediware.CAS.Domain.DynBLL()
        ' Binds forms by CK_CODE, with CKL_NAME as the text shown.
        ddlChklMaster.DataSource = objDynDAL.LoadDynMaster()
        ddlChklMaster.DataValueField = "CK_CODE"
        ddlChklMaster.DataTextField = "CKL_NAME"
        ddlChklMaster.DataBind()
    End Sub

    '=================================================================
    ' Methods     : FillRepeater
    ' Parameter   : Get selected form
    ' Description :  load data in repeater with selected checklist and page
    '-----------------------------------------------------------------
    Private Sub FillRepeater()
        Dim objDynDAL As New Cylaza.Mediware.CAS.Domain.DynBLL()
        Dim DT As DataTable
        ' Code of the group on the previous row. A row writes a group header only when its group
        ' code differs from this one.
        Dim sGroupCode As String = ""
        ' Set to -1 at each level-1 group and raised once for each subgroup under it. The value 0
        ' means the first subgroup, which opens a nested list, and any value of 0 or more means a
        ' subgroup item is open and must be closed.
        Dim iGroupCount As Integer = -1
        Dim iQuoteCount As Integer = 0
        Dim isNewGroup As Boolean
        Dim sTemp As String
        ' Collects split option pieces across commas while the double quotes seen so far are
        ' unbalanced.
        Dim sItemvalue As String = ""
        ' Code of the current level-1 group, compared with the next row's CPARENT_GROUP to decide
        ' whether that group's list item stays open.
        Dim sTopGroupCode As String = ""
        ' One row per data row, each holding the HTML fragment built from it. Bound in order, the
        ' fragments make up a single nested list.
        Dim DTHtml As New DataTable()
        DTHtml.Columns.Add("sHtml")
        ' With no pages the repeater is bound with no data, which empties it, and the page block
        ' is hidden.
        If rdolPage.Items.Count = 0 Then
            repChecklist.DataBind()
            RunScript("$('#divPage').hide();")
        Else
            ' A "Conn" request value is passed on to LoadDyn when present, and an empty string is
            ' passed otherwise.
            If Len(Request("Conn")) > 0 Then
                DT = objDynDAL.LoadDyn(rdolPage.SelectedValue, ddlChklMaster.SelectedValue, Request("Conn"))
            Else
                DT = objDynDAL.LoadDyn(rdolPage.SelectedValue, ddlChklMaster.SelectedValue, "")
            End If
            ' Rows are read in the order LoadDyn returns them, and each group's rows must come
            ' together, because opening and closing tags are decided by comparing each row with
            ' the next.
            For CntBind As Integer = 0 To DT.Rows.Count - 1

                isNewGroup = False
                ' The first fragment opens the outer list, which the last fragment closes.
                If CntBind = 0 Then
                    sTemp = "<ul>"
                Else
                    sTemp = ""
                End If

                ' Rows with an empty group code write no header and go straight to item output.
                If DT.Rows(CntBind).Item("CKG_CODE").ToString() <> "" Then

                    If sGroupCode <> DT.Rows(CntBind).Item("CKG_CODE") Then
                        ' A LEVEL 1 row starts a top group: the subgroup count is reset, and a
                        ' bold header with the group code in a hidden input is written. That list
                        ' item is left open for its items and subgroups.
                        If DT.Rows(CntBind).Item("LEVEL") = 1 Then
                            iGroupCount = (-1)
                            sTopGroupCode = DT.Rows(CntBind).Item("CKG_CODE")
                            sTemp += "<li> <span style='font-weight:bold;' id='spnHeader' >"
                            sTemp += DT.Rows(CntBind).Item("CKG_NAME") & " <input type='hidden' id='hdnChkGroup' value='" & sTopGroupCode & "'/> "
                            ' When the top group's row also carries an item, a hdnSubGroup marker
                            ' is added. Otherwise, if a next row exists and has a parent group, a
                            ' hdnQuestion marker is added.
                            If Not IsDBNull(DT.Rows(CntBind).Item("CD_CODE")) Then
                                sTemp += "<input type='hidden' id='hdnSubGroup' value='0'/>"
                            Else
                                If CntBind <> DT.Rows.Count - 1 Then
                                    If DT.Rows(CntBind + 1).Item("CPARENT_GROUP").ToString() <> "" Then
                                        sTemp += "<input type='hidden' id='hdnQuestion' value='0'/>"
                                    End If
                                End If
                            End If
                            sTemp += " </span>"
                        Else
                            ' A subgroup row raises the count, and the first subgroup under a top
                            ' group opens a nested list before its header.
                            iGroupCount += 1
                            If iGroupCount = 0 Then
                                sTemp += "<ul>"
                            End If
                            sTemp += "<li style='list-style-type:none;'> <span style='color:black;font-weight: bold;' id='spnHeader' class='spnSubHeader'>"
                            sTemp += DT.Rows(CntBind).Item("CKG_NAME") & " <input type='hidden' id='hdnChkGroup' value='" & DT.Rows(CntBind).Item("CKG_CODE") & "'/> </span>"

                        End If
                        ' Marks that this row opened a group, so the item section below starts a
                        ' new list for that group's items.
                        isNewGroup = True
                    End If
                    sGroupCode = DT.Rows(CntBind).Item("CKG_CODE")
                End If

                ' Rows with an item code write the item: a question div holding the description
                ' and a hidden item code, then an answer div with the input.
                If Not IsDBNull(DT.Rows(CntBind).Item("CD_CODE")) Then
                    If isNewGroup = True Then
                        sTemp += "<ul>"
                    End If
                    sTemp += "<li style='list-style-type:none;'><div class='divQuestion'>"

                    If Not IsDBNull(DT.Rows(CntBind).Item("CKD_DESC")) Then
                        sTemp += DT.Rows(CntBind).Item("CKD_DESC") & "<input type='hidden' id='hdnChkItem' value='"
                    End If

                    sTemp += DT.Rows(CntBind).Item("CD_CODE") & "' /> </div><div class='divAnswer'>"

                    ' The options are split on commas and then rejoined while quotes are
                    ' unbalanced, so a quoted option may hold commas. For example, "a,b",c splits
                    ' into "a / b" / c: the first piece has one quote, so its slot is left blank
                    ' and it is carried, the second makes two quotes and gives "a,b" with its
                    ' quotes kept, and c stands alone. Blank slots are skipped when rendering.
                    Dim strOptions As String() = DT.Rows(CntBind).Item("CKD_COMBO_ENTRY").ToString().Split(",")
                    For count As Integer = 0 To strOptions.Length - 1
                        sItemvalue += strOptions(count)
                        iQuoteCount = sItemvalue.Split(ControlChars.Quote).Length - 1
                        If iQuoteCount Mod 2 > 0 Then
                            strOptions(count) = ""
                            sItemvalue += ","
                        Else
                            ' When the quotes balance, the collected text is trimmed, each
                            ' quote-comma-quote sequence becomes a plain comma, and the collector
                            ' is reset.
                            strOptions(count) = sItemvalue.Trim.Replace(ControlChars.Quote & "," & ControlChars.Quote, ",")
                            sItemvalue = ""
                        End If
                    Next

                    If Not IsDBNull(DT.Rows(CntBind).Item("CKD_CONTROL_TYPE")) Then
                        ' "T" writes a text box, "M" a two-row text area, "K" an editable div with
                        ' the stored HTML, and "R" and "C" one radio or checkbox per non-blank
                        ' option. Any other value writes only the empty answer div.
                        Select Case DT.Rows(CntBind).Item("CKD_CONTROL_TYPE")
                            Case "T"
                                sTemp += "<input type='text' runat='server' />"
                            Case "M"
                                sTemp += "<textarea   style='width:90%'  rows='2'></textarea>"
                            Case "K"
                                sTemp += "<div class='divCkEditor' contenteditable='true' > " & DT.Rows(CntBind).Item("CKD_COMBO_ENTRY").ToString() & "</div>"
                            Case "R"
                                ' The option's index is added to the id so each input gets its own
                                ' id and label link, while all options share one name so radios
                                ' form a single group. Skipped blank slots leave gaps, as in
                                ' rdo{code}1 with no rdo{code}0.
                                For Cnt As Integer = 0 To strOptions.Length - 1
                                    If strOptions(Cnt) <> "" Then
                                        sTemp += "<div><input type='radio' id='rdo" & DT.Rows(CntBind).Item("CD_CODE")
                                        sTemp += Cnt & "' name='rdo" & DT.Rows(CntBind).Item("CD_CODE") & "' value='"
                                        sTemp += strOptions(Cnt) & "'/><label for='rdo" & DT.Rows(CntBind).Item("CD_CODE") & Cnt & "'>" & strOptions(Cnt) + "</label></div>"
                                    End If
                                Next
                                ' When CKD_OTHER is "Y", a hidden input in the same group is
                                ' added, labelled with the caption, next to a text box whose id
                                ' ends in "Other".
                                If DT.Rows(CntBind).Item("CKD_OTHER") = "Y" Then
                                    sTemp += "<div style='width:100%;'> <input type='radio' style='display:none;' id='rdo" & DT.Rows(CntBind).Item("CD_CODE") & "Other' name='rdo" & DT.Rows(CntBind).Item("CD_CODE") & "' />"
                                    sTemp += "<label for='rdo" & DT.Rows(CntBind).Item("CD_CODE") & "Other'>" & DT.Rows(CntBind).Item("CKD_OTHERCAPTION") & "</label> "
                                    sTemp += "<input type='text' id='txt" & DT.Rows(CntBind).Item("CD_CODE") & "Other' /> </div>"
                                End If
                            Case "C"
                                For Cnt As Integer = 0 To strOptions.Length - 1
                                    If strOptions(Cnt) <> "" Then
                                        sTemp += "<div><input type='checkbox' id='chk" & DT.Rows(CntBind).Item("CD_CODE") & Cnt & "' name='chk" & DT.Rows(CntBind).Item("CD_CODE") & "' value='"
                                        sTemp += strOptions(Cnt) & "'/><label for='chk" & DT.Rows(CntBind).Item("CD_CODE") & Cnt & "'>" & strOptions(Cnt) & "</label></div>"
                                    End If
                                Next
                                If DT.Rows(CntBind).Item("CKD_OTHER") = "Y" Then
                                    sTemp += "<div style='width:100%;'> <input type='checkbox' style='display:none;' id='chk"
                                    sTemp += DT.Rows(CntBind).Item("CD_CODE") & "Other' name='chk" & DT.Rows(CntBind).Item("CD_CODE") & "' />"
                                    sTemp += "<label for='chk" & DT.Rows(CntBind).Item("CD_CODE") & "Other'>"
                                    sTemp += DT.Rows(CntBind).Item("CKD_OTHERCAPTION") & "</label> "
                                    sTemp += "<input type='text' id='txt" & DT.Rows(CntBind).Item("CD_CODE") & "Other' /> </div>"
                                End If
                        End Select
                    End If

                    ' Closes the answer div and the item's list item.
                    sTemp += "</div></li>"


                    ' The group's item list is closed when the next row belongs to another group
                    ' or this is the last row. If a subgroup is open, its list item is closed as
                    ' well.
                    If CntBind <> DT.Rows.Count - 1 Then
                        If DT.Rows(CntBind).Item("CKG_CODE") <> DT.Rows(CntBind + 1).Item("CKG_CODE") Then
                            sTemp += "</ul>"
                            If iGroupCount >= 0 Then
                                sTemp += "</li>"
                            End If
                        End If
                    Else
                        sTemp += "</ul>"
                        If iGroupCount >= 0 Then
                            sTemp += "</li>"
                        End If
                    End If
                End If

                ' Moving from a row that has a parent group to one that has none closes the
                ' subgroup list opened under the top group.
                If CntBind <> DT.Rows.Count - 1 Then
                    If Not IsDBNull(DT.Rows(CntBind).Item("CPARENT_GROUP")) And IsDBNull(DT.Rows(CntBind + 1).Item("CPARENT_GROUP")) Then
                        sTemp += "</ul>"
                    End If
                End If

                ' When the group changes and the next group is not a child of the current top
                ' group, the top group's list item is closed. The last row always closes one.
                If CntBind <> DT.Rows.Count - 1 Then
                    If DT.Rows(CntBind).Item("CKG_CODE") <> DT.Rows(CntBind + 1).Item("CKG_CODE") Then

                        If sTopGroupCode <> DT.Rows(CntBind + 1).Item("CPARENT_GROUP").ToString() Then
                            sTemp += "</li>"
                        End If

                    End If
                Else
                    sTemp += "</li>"
                End If

                ' The last row closes the outer list opened by the first row.
                If CntBind = DT.Rows.Count - 1 Then
                    sTemp += "</ul>"
                End If

                Dim DR = DTHtml.NewRow()
                DR("sHtml") = sTemp
                ' With the request value Debug=True, each fragment is written to the log file
                ' before it is stored.
                If Len(Request("Debug")) > 0 AndAlso Request("Debug") = "True" Then
                    Dim Logger As New GenFunction
                    Logger.AddToLogFile("DynForm : " & sTemp, Nothing, "", "")
                End If
                DTHtml.Rows.Add(DR)
            Next
            DTHtml.AcceptChanges()
            repChecklist.DataSource = DTHtml
            repChecklist.DataBind()
            ' Hides any date picker pop-ups, which have class xdsoft_datetimepicker, after each
            ' rebind.
            RunScript("$('.xdsoft_datetimepicker').hide();")
        End If
    End Sub

    '=================================================================
    ' Methods     : FillPages
    ' Parameter   : Load pages
    ' Description : Load the radiobutton with pages for the selected checklist from DD_DYN_FORM_PAGE
    '-----------------------------------------------------------------
    Private Sub FillPages()
        Dim objDynDAL As New Cylaza.Mediware.CAS.Domain.DynBLL()
        ' Binds the pages of the selected form by NPAGENO, with CPAGENAME as the text shown.
        rdolPage.DataSource = objDynDAL.LoadPages(ddlChklMaster.SelectedValue)
        rdolPage.DataValueField = "NPAGENO"
        rdolPage.DataTextField = "CPAGENAME"
        rdolPage.DataBind()
        ' A form with no stored pages still gets "Page 1", so after this step the list is never
        ' empty and the first page is selected.
        If rdolPage.Items.Count = 0 Then
            rdolPage.Items.Add(New ListItem("Page 1", "1"))
        End If
        rdolPage.Items(0).Selected = True

    End Sub

    '=================================================================
    ' Methods     : AddPage
    ' Parameter   : Add page
    ' Description : Add page in DD_DYN_FORM_PAGE
    '-----------------------------------------------------------------
    Private Sub AddPage()
        ' Adds and selects the next page number in the same way as imgbtnAddPage_Click, but
        ' without the DynBLL call or the empty-page check.
        rdolPage.Items.Add(New ListItem("Page " + (rdolPage.Items.Count + 1).ToString(), rdolPage.Items.Count + 1))
        rdolPage.Items(rdolPage.Items.Count - 1).Selected = True
        rdolPage.SelectedValue = rdolPage.Items.Count
        FillRepeater()
    End Sub

    '=================================================================
    ' Methods     : RunScript
    ' Arguments   : ByVal Script As String
    ' Description : Register a client script block
    '-----------------------------------------------------------------
    Private Sub RunScript(ByVal Script As String, Optional ByVal addScriptTag As Boolean = False)
        ' With addScriptTag the script is wrapped to run on document ready. The calls here all use
        ' the default False.
        If addScriptTag Then
            Script = "$(document).ready(function() {   " & Script & "});"
        End If
        ' The key combines the current time with the next value from Rnd, so several scripts
        ' registered in one request get different keys and are all emitted. A repeated type and
        ' key pair would be registered only once. The last argument makes the script manager add
        ' the script tags.
        ScriptManager.RegisterClientScriptBlock(Me, Me.[GetType](), DateTime.Now.ToString("yyyyMMddHHmmss") + CStr(Rnd(1500)), Script, True)
    End Sub

    '=================================================================
    ' Methods     : DisableControls
    ' Parameter   : Disable control
    ' Description : Disable control if visit is closed
    '-----------------------------------------------------------------
    Private Sub DisableControls()
        Try
            Dim isEditable As Boolean = True
            Dim objOpconsultBLL As New Cylaza.Mediware.CAS.Domain.OpConsultBLL()

            ' Editability is decided from the VisitNo, pt_no and DoCode request values. When the
            ' visit is not editable, all inputs, selects, text areas and the two repeat buttons
            ' are disabled once the document is ready.
            isEditable = objOpconsultBLL.IsEditable(Request.Item("VisitNo"), Request.Item("pt_no"), Request.Item("DoCode"))
            If Not isEditable Then
                RunScript("$(document).ready(function() {    $('input, select,  textarea, #btnRepeatSelected, #btnRepeatAll').attr('disabled','disabled'); });")
            End If
        Catch ex As Exception
            Dim objcom = New GenFunction()
            objcom.AddToLogFile("Method : " & Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & System.Web.HttpContext.Current.Request.RawUrl, ex, "", "")
        End Try
    End Sub

    '=================================================================
    ' Methods     : CreatTable
    ' Parameter   : Create Table
    ' Arguments   :  <WebMethod()> ByVal paramData As Dictionary(Of String, String)
    ' Description : Creat Table query if it is New Dynamic form
    '-----------------------------------------------------------------
    <WebMethod()> _
    Public Shared Function CreatTable(ByVal paramData As Dictionary(Of String, String)) As Boolean
        Dim objcom = New GenFunction()
        Dim objDynDAL As New Cylaza.Mediware.CAS.Domain.DynBLL()
        Dim table As New List(Of Cylaza.Mediware.CAS.Core.DynDto)
        Try
            ' The id and type lists are parallel comma-separated arrays read by the same index.
            ' Element 0 is skipped, and a shorter type list throws inside the Try, which returns
            ' False.
            Dim NameArray As String() = paramData("id").Split(",")
            Dim TypeArray As String() = paramData("type").Split(",")
            If Not IsSafeIdentifier(paramData("name")) Then
                Return False
            End If
            Dim dtoDynSlno As New Cylaza.Mediware.CAS.Core.DynDto
            ' Fixed columns come first in the list, with TableField set and no table name.
            dtoDynSlno.TableField = "SLNO number(10)"
            table.Add(dtoDynSlno)
            Dim dtoDynformCode As New Cylaza.Mediware.CAS.Core.DynDto
            dtoDynformCode.TableField = "CK_CODE char(4)"
            table.Add(dtoDynformCode)
            Dim dtoDynDocode As New Cylaza.Mediware.CAS.Core.DynDto
            dtoDynDocode.TableField = "DO_CODE char(4)"
            table.Add(dtoDynDocode)
            Dim dtoDynIPNo As New Cylaza.Mediware.CAS.Core.DynDto
            dtoDynIPNo.TableField = "ip_no char(10)"
            table.Add(dtoDynIPNo)
            Dim dtoDynEpisode As New Cylaza.Mediware.CAS.Core.DynDto
            dtoDynEpisode.TableField = "vsc_slno char(10)"
            table.Add(dtoDynEpisode)
            Dim dtoDynPtno As New Cylaza.Mediware.CAS.Core.DynDto
            dtoDynPtno.TableField = "pt_no char(10)"
            table.Add(dtoDynPtno)
            Dim dtoDynDate As New Cylaza.Mediware.CAS.Core.DynDto
            dtoDynDate.TableField = "EDT_DATE date"
            table.Add(dtoDynDate)
            Dim dtoDynName As New Cylaza.Mediware.CAS.Core.DynDto
            ' A DTO carrying only the table name, "DYN" plus the posted name, follows the fixed
            ' columns. For example, the name VITALS gives DYNVITALS.
            dtoDynName.Tablename = "DYN" + paramData("name")
            table.Add(dtoDynName)
            For Cnt As Integer = 1 To NameArray.Length() - 1
                Dim dtoDynField As New Cylaza.Mediware.CAS.Core.DynDto
                ' Each id is cut to 15 characters before it is checked and used. For example,
                ' temperature_reading becomes temperature_rea, so ids that agree in their first 15
                ' characters give the same column name.
                If Not IsSafeIdentifier(Left(NameArray(Cnt), 15)) Then
                    Return False
                End If
                ' Checkbox and radio fields get a one-character column, and any other type gets
                ' varchar2(3000).
                If TypeArray(Cnt) = "checkbox" Then
                    dtoDynField.TableField = Left(NameArray(Cnt), 15) & "  char(1) "
                ElseIf TypeArray(Cnt) = "radio" Then
                    dtoDynField.TableField = Left(NameArray(Cnt), 15) & "  char(1) "
                Else
                    dtoDynField.TableField = Left(NameArray(Cnt), 15) & "  varchar2(3000) "
                End If
                dtoDynField.Tablename = "DYN" + paramData("name")
                table.Add(dtoDynField)
            Next
            ' Runs only after every name has passed the check, because any failure returns False
            ' before this call.
            objDynDAL.CreateDynTable(table)
            Return True
        Catch ex As Exception
            ' Failures are logged with the method name and request URL, and the caller gets False
            ' rather than an exception.
            objcom.AddToLogFile("Method : " & Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & System.Web.HttpContext.Current.Request.RawUrl, ex, "", "")
            Return False
        End Try
    End Function

    '=================================================================
    ' Methods     : IsSafeIdentifier
    ' Arguments   : ByVal value As String
    ' Description : Allow only letters, digits, _, $ and # in table and column names
    '-----------------------------------------------------------------
    Private Shared Function IsSafeIdentifier(ByVal value As String) As Boolean
        ' Only letters, digits, underscore, dollar and hash pass. Nothing is treated as an empty
        ' string, and the empty string passes because the pattern allows zero characters.
        Return System.Text.RegularExpressions.Regex.IsMatch(If(value, ""), "^[A-Za-z0-9_$#]*$")
    End Function
End Class
