Partial Class eiauth
	Inherits System.Web.UI.Page

	Protected Sub Page_LoadComplete(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.LoadComplete
		On Error Resume Next
		' Every request gets status 401 while the page output closes the browser window.
		Response.StatusCode = 401

		Dim theScript As String = "<script language=javascript>window.close();</script>"

		' Guarded by key so the script is registered once.
		If Not ClientScript.IsStartupScriptRegistered("clientScript") Then
			ClientScript.RegisterStartupScript(Me.Page.GetType(), "clientScript", theScript)
		End If
	End Sub

End Class
