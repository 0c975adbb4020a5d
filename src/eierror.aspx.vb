Partial Public Class eierror
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Holds the "error" query value that selects which message is built.
    ''' </summary>
    Dim eierrorcode As String = ""


#Region "Page Events"

    ''' <summary>
    ''' Points the retry button back at the default page with the same eitp and eiptsi, and hides
    ''' the licence panel and retry button. It then fills the label for the error code, compared
    ''' without case; an unknown code leaves the label as it is.
    ''' </summary>
    Protected Sub Page_PreLoad(sender As Object, e As EventArgs) Handles Me.PreLoad
        ' process a query string to determine if we need to send an error message

        'page designer properties
        eiretrybutton1.PostBackUrl = "~/eidefault.aspx?eitp=" & Request.QueryString("eitp") & "&eiptsi=" & Request.QueryString("eiptsi")

        ' This contact text stays visible unless the chosen message builder hides it.
        eierrorlabel2.Text = "<BR /><BR /><BR />Visit us at: <a href='http://www.vendor.example'>http://www.vendor.example </a><BR /><BR />Email us at <a href='mailto:info@vendor.example'>info@vendor.example</a><BR />"
        licensediv1.Visible = False
        eiretrybutton1.Visible = False
        eierrorcode = Request.QueryString("error")
        If UCase(eierrorcode) = UCase("ACCESSDENIED") Then accessdeniedbuild()
        If UCase(eierrorcode) = UCase("LICENSINGNOTFINISHED") Then licensingnotfinished()

        If UCase(eierrorcode) = UCase("HOMEMENUNOTEXIST") Then homemenunotexist()
        If UCase(eierrorcode) = UCase("NOTIE") Then notie()
        If UCase(eierrorcode) = UCase("NOLICENSE") Then nolicense()

        eiretrybutton1.DataBind()
        eierrorlabel1.DataBind()
        eierrordiv1.DataBind()
        eierrorbody1.DataBind()

    End Sub


#End Region

#Region "Error Pages"

    ''' <summary>
    ''' The only message that shows the licence input panel.
    ''' </summary>
    Sub nolicense()
        eierrorlabel1.Text = "<h4><BR /><BR /><BR /><BR />The Trial period has ended!" _
        & "<BR /><BR /><BR />Enter your new license in the box below and hit the 'Update License' button.<BR /><BR /><BR /></h4>"
        licensediv1.Visible = True
    End Sub

    Private Sub accessdeniedbuild()
        eierrorlabel1.Text = "<p style=""margin-left: 40px; font-size:12pt""><br>Access Denied</p>" & vbCrLf
        eierrorlabel1.Text += "<p style=""margin-left: 40px; font-size:8pt""><br><br>You are not authorized to access the requested resource. If you require access please request it from the relevant content publisher." & vbCrLf
        eierrorlabel1.Text += "<br>&nbsp; &nbsp; &nbsp; &nbsp; &nbsp; &nbsp; </p>" & vbCrLf
        eierrorlabel2.Visible = False
    End Sub

    Private Sub notie()
        eierrorlabel1.Text = "<p style=""margin-left: 40px; font-size:12pt""><br>UNC Paths are not supported by this browser</p>" & vbCrLf
        ' The location comes from the query string and is HTML-encoded before it goes into the
        ' page.
        eierrorlabel1.Text += "<p style=""margin-left: 40px; font-size:8pt""><br><br>Create a Network Place, a Mapped Drive or Shortcut to the following location: " & Server.HtmlEncode(Request.QueryString("loc")) & vbCrLf
        eierrorlabel1.Text += "<p style=""margin-left: 40px; font-size:8pt""><br><br>Please use the back button on your browser to return." & vbCrLf
        eierrorlabel1.Text += "<br><br>&nbsp; &nbsp; &nbsp; &nbsp; &nbsp; &nbsp; </p>" & vbCrLf
        eierrorlabel2.Visible = False
    End Sub

    Private Sub licensingnotfinished()
        eierrorlabel1.Text = "<p style=""margin-left: 40px; font-size:12pt""><br>Licensing process not complete" & vbCrLf
        eierrorlabel1.Text += "<p style=""margin-left: 40px; font-size:8pt""><br><br>You are not authorized to access the requested resource. Please log in as an Administrator to complete the process." & vbCrLf
        eierrorlabel1.Text += "<br><br>&nbsp; &nbsp; &nbsp; &nbsp; &nbsp; &nbsp; </p>" & vbCrLf
    End Sub



    Private Sub homemenunotexist()
        eierrorlabel1.Text = "<p style=""margin-left: 40px; font-size:12pt""><br>The home directory doesn't exist!</h2><h6></p>" & vbCrLf
        eierrorlabel1.Text += "<p style=""margin-left: 40px; font-size:8pt""><br><br>It is currently configured as the 'Homemenuitem' within the 'eisettings.ini' file" & vbCrLf
        eierrorlabel1.Text += "<br><br></p></p>" & vbCrLf
    End Sub

#End Region

#Region "User interactions"
    ''' <summary>
    ''' Stores the entered text as this site's serial, under the per-site registry key that the
    ''' default page's licence check reads. The retry button is then revealed so the user can go
    ''' back, and the serial is checked on the next load of the default page.
    ''' </summary>
    Protected Sub eilicensebutton1_Click(sender As Object, e As EventArgs) Handles eilicensebutton1.Click
        My.Computer.Registry.SetValue("HKEY_LOCAL_MACHINE\SOFTWARE\EasyIntranet\" & My.Computer.FileSystem.GetName(MapPath(".")), "SerialNumber", eilicenseinput1.Text)
        eiretrybutton1.Visible = True

    End Sub

#End Region



End Class
