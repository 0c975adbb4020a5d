' Mono, the host here, leaves a thread abort pending after a Response.Redirect inside On Error Resume Next: the page
' goes on, and the abort later strikes another request that the same thread serves. The end of each request clears it.
Public Class eiglobal
    Inherits System.Web.HttpApplication

    Sub Application_EndRequest(ByVal sender As Object, ByVal e As EventArgs)
        If (System.Threading.Thread.CurrentThread.ThreadState And System.Threading.ThreadState.AbortRequested) <> 0 Then
            System.Threading.Thread.ResetAbort()
        End If
    End Sub
End Class
