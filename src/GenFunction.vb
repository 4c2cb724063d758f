Imports System.Web

'=================================================================
' Class       : GenFunction
' Description : Functions shared by the pages: the session check and the log file
'-----------------------------------------------------------------
Public Class GenFunction
    Private Shared ReadOnly LogLock As New Object()

    ' Sends a request whose session has no user code to the sign-in page, which comes back here.
    Public Sub CheckSession()
        Dim context As HttpContext = HttpContext.Current
        If String.IsNullOrEmpty(CStr(context.Session("UserCode"))) Then
            context.Response.Redirect("~/Login.aspx?ReturnUrl=" & HttpUtility.UrlEncode(context.Request.RawUrl), True)
        End If
    End Sub

    ' Appends a dated line to App_Data/DynForm.log: the message, the exception's message and
    ' stack when one is given, and the two strings when they are not empty.
    Public Sub AddToLogFile(ByVal message As String, ByVal ex As Exception, ByVal text1 As String, ByVal text2 As String)
        Dim line As String = DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss") & " " & message
        If ex IsNot Nothing Then line &= " | " & ex.Message & Environment.NewLine & ex.StackTrace
        If Not String.IsNullOrEmpty(text1) Then line &= " | " & text1
        If Not String.IsNullOrEmpty(text2) Then line &= " | " & text2
        SyncLock LogLock
            IO.File.AppendAllText(IO.Path.Combine(HttpRuntime.AppDomainAppPath, "App_Data", "DynForm.log"), line & Environment.NewLine)
        End SyncLock
    End Sub
End Class
