Namespace Cylaza.Mediware.CAS.Domain
    '=================================================================
    ' Class       : OpConsultBLL
    ' Description : Consultation visits (OP_VISIT)
    '-----------------------------------------------------------------
    Public Class OpConsultBLL
        ' A visit is editable unless it is recorded closed.
        Public Function IsEditable(ByVal visitNo As String, ByVal ptNo As String, ByVal doCode As String) As Boolean
            Return Query("", "SELECT 1 FROM OP_VISIT WHERE VISIT_NO = @p0 AND PT_NO = @p1 AND DO_CODE = @p2 AND CLOSED = 'Y'", visitNo, ptNo, doCode).Rows.Count = 0
        End Function
    End Class
End Namespace
