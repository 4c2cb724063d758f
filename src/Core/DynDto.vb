Namespace Cylaza.Mediware.CAS.Core
    '=================================================================
    ' Class       : DynDto
    ' Description : Values of a dynamic form's group, question or data table handed to DynBLL
    '-----------------------------------------------------------------
    Public Class DynDto
        Public Property FormCode As String
        Public Property PageNo As Integer
        Public Property UserCode As String
        ''' <summary>
        ''' Empty or Nothing makes DynBLL.AddGroup insert a new group under the next code; any other
        ''' value renames that group of FormCode.
        ''' </summary>
        Public Property FormGroupCode As String
        Public Property FormGroupName As String
        ''' <summary>
        ''' An empty value is stored as NULL, which makes the group a top group of its page.
        ''' </summary>
        Public Property parentGroupCode As String
        Public Property FormGroupOrder As Integer
        ''' <summary>
        ''' Empty or Nothing makes DynBLL.AddItem insert a new question; any other value updates
        ''' that question.
        ''' </summary>
        Public Property FormDetCode As String
        Public Property FormDetDesc As String
        Public Property FormDetOrder As Integer
        Public Property FormDetStatus As String
        Public Property FormControlType As String
        Public Property FormDetMultipleData As String
        Public Property FormDetOther As String
        Public Property FormDetOtherCaption As String
        Public Property Tablename As String
        Public Property TableField As String
    End Class
End Namespace
