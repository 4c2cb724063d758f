Imports Cylaza.Mediware.CAS.Core

Namespace Cylaza.Mediware.CAS.Domain
    '=================================================================
    ' Class       : DynBLL
    ' Description : Forms, pages, groups and questions of the dynamic form designer
    '               (DD_DYN_FORM_MST, DD_DYN_FORM_PAGE, DD_DYN_FORM_GROUP, DD_DYN_FORM_DET)
    '               and the data table each form gets
    '-----------------------------------------------------------------
    Public Class DynBLL
        Public Function LoadDynMaster() As DataTable
            Return Query("", "SELECT CK_CODE, CKL_NAME FROM DD_DYN_FORM_MST ORDER BY CK_CODE")
        End Function

        Public Sub AddForm(ByVal formName As String, ByVal userCode As String, ByVal formType As String)
            Execute("INSERT INTO DD_DYN_FORM_MST (CK_CODE, CKL_NAME, CKL_TYPE, CUSER, EDT_DATE) VALUES (@p0, @p1, @p2, @p3, @p4)",
                    NextCode("DD_DYN_FORM_MST", "CK_CODE"), formName, formType, userCode, DateTime.Now)
        End Sub

        Public Function LoadPages(ByVal formCode As String) As DataTable
            Return Query("", "SELECT NPAGENO, CPAGENAME FROM DD_DYN_FORM_PAGE WHERE CK_CODE = @p0 ORDER BY NPAGENO", formCode)
        End Function

        ' Returns the groups of page pageCount, the last page. Only when it has some are the
        ' pages 1 to pageCount + 1 recorded.
        Public Function AddPages(ByVal formCode As String, ByVal pageCount As Integer) As DataTable
            Dim DT As DataTable = Query("", "SELECT CKG_CODE FROM DD_DYN_FORM_GROUP WHERE CK_CODE = @p0 AND NPAGENO = @p1", formCode, pageCount)
            If DT.Rows.Count > 0 Then
                For pageNo As Integer = 1 To pageCount + 1
                    Execute("INSERT OR IGNORE INTO DD_DYN_FORM_PAGE (CK_CODE, NPAGENO, CPAGENAME) VALUES (@p0, @p1, @p2)", formCode, pageNo, "Page " & pageNo)
                Next
            End If
            Return DT
        End Function

        ' Renames the group FormGroupCode, or adds a group under parentGroupCode (at the top when
        ' it is empty) on page PageNo.
        Public Sub AddGroup(ByVal dto As DynDto)
            If Not String.IsNullOrEmpty(dto.FormGroupCode) Then
                Execute("UPDATE DD_DYN_FORM_GROUP SET CKG_NAME = @p0, CUSER = @p1, EDT_DATE = @p2 WHERE CKG_CODE = @p3 AND CK_CODE = @p4",
                        dto.FormGroupName, dto.UserCode, DateTime.Now, dto.FormGroupCode, dto.FormCode)
            Else
                Execute("INSERT INTO DD_DYN_FORM_GROUP (CKG_CODE, CK_CODE, CKG_NAME, CPARENT_GROUP, NORDER, NPAGENO, CUSER, EDT_DATE) VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6, @p7)",
                        NextCode("DD_DYN_FORM_GROUP", "CKG_CODE"), dto.FormCode, dto.FormGroupName, If(dto.parentGroupCode = "", Nothing, dto.parentGroupCode),
                        dto.FormGroupOrder, dto.PageNo, dto.UserCode, DateTime.Now)
            End If
        End Sub

        Public Function LoadFormGroup(ByVal groupCode As String, ByVal formCode As String) As String
            Dim DT As DataTable = Query("", "SELECT CKG_NAME FROM DD_DYN_FORM_GROUP WHERE CKG_CODE = @p0 AND CK_CODE = @p1", groupCode, formCode)
            Return If(DT.Rows.Count > 0, DT.Rows(0).Item("CKG_NAME").ToString(), "")
        End Function

        ' Deletes the group, the groups under it at every level, and their questions.
        Public Sub DeleteGroup(ByVal dto As DynDto)
            Const subGroups As String = "WITH RECURSIVE SUB(CODE) AS (SELECT @p0 UNION SELECT G.CKG_CODE FROM DD_DYN_FORM_GROUP G JOIN SUB ON G.CPARENT_GROUP = SUB.CODE) "
            Execute(subGroups & "DELETE FROM DD_DYN_FORM_DET WHERE CK_CODE = @p1 AND CKG_CODE IN (SELECT CODE FROM SUB)", dto.FormGroupCode, dto.FormCode)
            Execute(subGroups & "DELETE FROM DD_DYN_FORM_GROUP WHERE CK_CODE = @p1 AND CKG_CODE IN (SELECT CODE FROM SUB)", dto.FormGroupCode, dto.FormCode)
        End Sub

        ' Updates the question FormDetCode, or adds a question to the group FormGroupCode.
        Public Sub AddItem(ByVal dto As DynDto)
            If Not String.IsNullOrEmpty(dto.FormDetCode) Then
                Execute("UPDATE DD_DYN_FORM_DET SET CKD_DESC = @p0, CKD_ORDER = @p1, CKD_STATUS = @p2, CKD_CONTROL_TYPE = @p3, CKD_COMBO_ENTRY = @p4, CKD_OTHER = @p5, CKD_OTHERCAPTION = @p6, CUSER = @p7, EDT_DATE = @p8 WHERE CD_CODE = @p9 AND CK_CODE = @p10",
                        dto.FormDetDesc, dto.FormDetOrder, dto.FormDetStatus, dto.FormControlType, dto.FormDetMultipleData, dto.FormDetOther, dto.FormDetOtherCaption,
                        dto.UserCode, DateTime.Now, dto.FormDetCode, dto.FormCode)
            Else
                Execute("INSERT INTO DD_DYN_FORM_DET (CKD_DESC, CKD_ORDER, CKD_STATUS, CKD_CONTROL_TYPE, CKD_COMBO_ENTRY, CKD_OTHER, CKD_OTHERCAPTION, CUSER, EDT_DATE, CD_CODE, CK_CODE, CKG_CODE) VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6, @p7, @p8, @p9, @p10, @p11)",
                        dto.FormDetDesc, dto.FormDetOrder, dto.FormDetStatus, dto.FormControlType, dto.FormDetMultipleData, dto.FormDetOther, dto.FormDetOtherCaption,
                        dto.UserCode, DateTime.Now, NextCode("DD_DYN_FORM_DET", "CD_CODE"), dto.FormCode, dto.FormGroupCode)
            End If
        End Sub

        Public Function LoadItem(ByVal formCode As String, ByVal itemCode As String) As DataTable
            Return Query("", "SELECT CKD_DESC, CKD_ORDER, CKD_CONTROL_TYPE, CKD_COMBO_ENTRY, CKD_OTHER, CKD_OTHERCAPTION FROM DD_DYN_FORM_DET WHERE CK_CODE = @p0 AND CD_CODE = @p1", formCode, itemCode)
        End Function

        Public Sub DeleteItem(ByVal dto As DynDto)
            Execute("DELETE FROM DD_DYN_FORM_DET WHERE CD_CODE = @p0 AND CK_CODE = @p1", dto.FormDetCode, dto.FormCode)
        End Sub

        ' The groups of a form's page in tree order, each with its questions by their order, then
        ' its sub groups: one row a question, one row for a group with none. conn names the
        ' connection string to read, the default one when it is empty.
        Public Function LoadDyn(ByVal pageNo As String, ByVal formCode As String, ByVal conn As String) As DataTable
            Return Query(conn, "WITH RECURSIVE TREE(CODE, LEVEL, PATH) AS (" &
                "SELECT CKG_CODE, 1, printf('%06d%s', NORDER, CKG_CODE) FROM DD_DYN_FORM_GROUP WHERE CK_CODE = @p0 AND NPAGENO = @p1 AND CPARENT_GROUP IS NULL " &
                "UNION ALL SELECT G.CKG_CODE, TREE.LEVEL + 1, TREE.PATH || '/' || printf('%06d%s', G.NORDER, G.CKG_CODE) FROM DD_DYN_FORM_GROUP G JOIN TREE ON G.CPARENT_GROUP = TREE.CODE) " &
                "SELECT G.CKG_CODE, TREE.LEVEL, G.CKG_NAME, D.CD_CODE, G.CPARENT_GROUP, D.CKD_DESC, D.CKD_COMBO_ENTRY, D.CKD_CONTROL_TYPE, D.CKD_OTHER, D.CKD_OTHERCAPTION " &
                "FROM TREE JOIN DD_DYN_FORM_GROUP G ON G.CKG_CODE = TREE.CODE LEFT JOIN DD_DYN_FORM_DET D ON D.CKG_CODE = G.CKG_CODE " &
                "ORDER BY TREE.PATH, D.CKD_ORDER, D.CD_CODE", formCode, pageNo)
        End Function

        ' Creates the table named by the entry that carries Tablename, with a column for each
        ' TableField in order.
        Public Sub CreateDynTable(ByVal table As List(Of DynDto))
            Dim fields As New List(Of String)
            For Each dto As DynDto In table
                If Not String.IsNullOrEmpty(dto.TableField) Then fields.Add(dto.TableField)
            Next
            Execute("CREATE TABLE " & table.Find(Function(dto) Not String.IsNullOrEmpty(dto.Tablename)).Tablename & " (" & String.Join(", ", fields) & ")")
        End Sub
    End Class
End Namespace
