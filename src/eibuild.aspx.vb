Option Strict On
Option Explicit On

Imports System.Data.SqlClient
Imports System.Web
Imports System.Web.Security
Imports System.ComponentModel
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.IO
Imports System.IO.Compression
Imports System.Security
Imports Microsoft.Win32

Partial Public Class eibuild
    Inherits System.Web.UI.Page

    Protected ReadOnly Property Profile() As System.Web.Profile.DefaultProfile
        Get
            Return CType(Me.Context.Profile, System.Web.Profile.DefaultProfile)
        End Get
    End Property

    Protected ReadOnly Property ApplicationInstance() As _
     HttpApplication
        Get
            Return Me.Context.ApplicationInstance
        End Get
    End Property

    Protected Sub Page_PreLoad(ByVal sender As Object, _
    ByVal e As System.EventArgs) Handles Me.PreLoad
        ' With On Error Resume Next, any statement in this handler that raises an error is skipped
        ' and execution carries on with the following statement, so a failed step never stops the
        ' page from loading.
        On Error Resume Next

        eibuildupdatepanel1Label1.Text = ""
        eibuildupdatepanel2Label1.Text = ""
        eibuildupdatepanel3Label1.Text = ""

        ' Strips the last URL segment from the executing path to get the page's folder; for
        ' "/app/sub/eibuild.aspx" the segment "eibuild.aspx" is 12 characters long, and removing
        ' the last 12 leaves "/app/sub/", which MapPath then turns into the physical folder.
        eivirtpath = Request.CurrentExecutionFilePath.Remove(Request.CurrentExecutionFilePath.Length - Request.Url.Segments(Request.Url.Segments.Length - 1).Length)
        eirealpath = MapPath(eivirtpath)

        ' Nothing compares equal to "" here, so eiptsi is overwritten when the parameter has a
        ' value or is absent, and keeps its earlier value only when the parameter is present but
        ' empty.
        If Request.QueryString("eiptsi") <> "" Or Request.QueryString("eiptsi") Is Nothing Then
            eiptsi = Request.QueryString("eiptsi")
        End If

        'AND THIS FOR FULL FULL BUILD
        If UCase(Request.QueryString("eifullbuild")) = UCase("true") Then
            ' A full build hides the admin panel and runs the lockdown-and-template pass, reloads
            ' settings, rebuilds the root paths and calls Build, then repeats the lockdown and
            ' settings steps before leaving for eidefault.aspx.
            eibuilddiv1.Disabled = True
            eibuilddiv1.Visible = False

            eibuildlockdownntfsandcopytemplateClk()

            eierrorchecksettingsfiles()
            eierrorchecksettingsfiles()
            eivirtpathtorootitem = eivirtpath & eidefaultrootpath
            ' The root paths must be recomputed after the settings are read, because
            ' eidefaultrootpath comes from those settings.
            eirealpathtoroot = Server.MapPath(eivirtpathtorootitem)
            Build()

            eibuildlockdownntfsandcopytemplateClk()

            eierrorchecksettingsfiles()
            eierrorchecksettingsfiles()
            eivirtpathtorootitem = eivirtpath & eidefaultrootpath
            eirealpathtoroot = Server.MapPath(eivirtpathtorootitem)
            Response.Redirect("eidefault.aspx")
        End If

        If Not IsPostBack Then
            ' Settings are loaded only on the first request, and only when eisettings.ini can be
            ' accessed; postbacks keep whatever the form already holds.
            If caniaccessfile(MapPath("eisettings.ini"), True) = True Then
                eierrorchecksettingsfiles()
                eierrorchecksettingsfiles()
                eivirtpathtorootitem = eivirtpath & eidefaultrootpath
                eirealpathtoroot = Server.MapPath(eivirtpathtorootitem)

                ' An update request reuses the same path the update button takes, so eiptsi is
                ' passed on to the updater page.
                If UCase(Request.QueryString("eiupdatenfullbuild")) = UCase("true") Then
                    eibuilddiv1.Disabled = True
                    eibuilddiv1.Visible = False
                    eibuildupdateClk()
                    Response.Redirect("eidefault.aspx")
                End If

                ' The build panel is shown only when eiadmin=true; any other value, or no value,
                ' keeps it hidden and disabled.
                If UCase(Request.QueryString("eiadmin")) = UCase("true") Then
                    eibuilddiv1.Disabled = False
                    eibuilddiv1.Visible = True
                    'do nothing
                Else
                    eibuilddiv1.Disabled = True
                    eibuilddiv1.Visible = False
                End If
            End If
        End If


        ' An empty searchform leaves the page unchanged; a value of 1 with no frombody hides the
        ' lockdown button and the second panel and swaps the header image.
        If UCase(Request.QueryString("searchform")) = "" Then
        Else
            If CDbl(UCase(Request.QueryString("searchform"))) = 1 Then
                If UCase(Request.QueryString("frombody")) = "" Then
                    eibuildlockdownntfsandcopytemplate.Enabled = False
                    eibuildlockdownntfsandcopytemplate.Visible = False
                    br1.Visible = False
                    eibuildimg1.Src = "images/easysearch.bmp"
                    eibuildimg1.Style("top") = "0px"
                    eibuildimg1.DataBind()
                    eibuildupdatepanel2.Visible = False
                End If
            End If
        End If
    End Sub

    Protected Sub eilinkbutton1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles eilinkbutton1.Click
        ' Each of these three handlers toggles one options table; showing a table calls
        ' eierrorchecksettingsfiles again, which is why the button text warns that unsaved changes
        ' are discarded.
        If eibuildtable1.Visible = True Then
            eibuildtable1.Visible = False
            eilinkbutton1.CssClass = "stdbutton"
            eilinkbutton1.Text = "Show Standard Options"
        Else
            eibuildtable1.Visible = True
            eilinkbutton1.CssClass = "widebutton"
            eilinkbutton1.Text = "Hide Standard Options & Discard Changes"
            eierrorchecksettingsfiles()
        End If
    End Sub
    Protected Sub eilinkbutton2_Click(ByVal sender As Object, ByVal e As EventArgs) Handles eilinkbutton2.Click
        If eibuildtable2.Visible = True Then
            eibuildtable2.Visible = False
            eilinkbutton2.CssClass = "stdbutton"
            eilinkbutton2.Text = "Show Skin Options"
        Else
            eibuildtable2.Visible = True
            eilinkbutton2.CssClass = "widebutton"
            eilinkbutton2.Text = "Hide Skin Options & Discard Changes"
            eierrorchecksettingsfiles()
        End If
    End Sub
    Protected Sub eilinkbutton3_Click(ByVal sender As Object, ByVal e As EventArgs) Handles eilinkbutton3.Click
        If eibuildtable3.Visible = True Then
            eibuildtable3.Visible = False
            eilinkbutton3.CssClass = "stdbutton"
            eilinkbutton3.Text = "Show Gradient Creator Options"
        Else
            eibuildtable3.Visible = True
            eilinkbutton3.CssClass = "widebutton"
            eilinkbutton3.Text = "Hide Gradient Creator Options & Discard Changes"
            eierrorchecksettingsfiles()
        End If
    End Sub

    'license form

    Protected Sub eilicensebutton1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles eilicensebutton1.Click
        Try
            ' The value is written under HKEY_LOCAL_MACHINE in a subkey named after the last
            ' folder of this page's physical path, so each installation folder keeps its own
            ' SerialNumber; a failure such as missing rights is shown in the first panel's label.
            My.Computer.Registry.SetValue("HKEY_LOCAL_MACHINE\SOFTWARE\EasyIntranet\" & My.Computer.FileSystem.GetName(MapPath(".")), "SerialNumber", eilicenseinput1.Text)
            ' The Contains check makes " - Ok" appear only once, however many times the button
            ' succeeds.
            If eilicensebutton1.Text.Contains(" - Ok") = False Then
                eilicensebutton1.Text += " - Ok"
            End If
        Catch ex As Exception
            eibuildupdatepanel1Label1.Text = ex.Message
        End Try
    End Sub

    ''' <summary>
    ''' Settings are reloaded immediately before Build so that it works from the current files.
    ''' </summary>
    Protected Sub eibuildbuild_Click(ByVal sender As Object, ByVal e As EventArgs) Handles eibuildbuild.Click
        eierrorchecksettingsfiles()
        Build()
    End Sub

    Protected Sub eibuildlockdownntfsandcopytemplate_Click(ByVal sender As Object, ByVal e As EventArgs) Handles eibuildlockdownntfsandcopytemplate.Click
        eibuildlockdownntfsandcopytemplateClk()
    End Sub

    ''' <summary>
    ''' Runs two passes over the secure area names, matching each name case-insensitively against
    ''' the direct subfolders of the root: the first pass applies NTFS permissions to every match,
    ''' and the second copies the template folder into each match.
    ''' </summary>
    Protected Sub eibuildlockdownntfsandcopytemplateClk()
        Try
            readsettingsfiles()
            Dim areaname As String = ""

            eivirtpathtorootitem = eivirtpath & eidefaultrootpath
            eirealpathtoroot = Server.MapPath(eivirtpathtorootitem)
            ' The label is cleared first so that any text present after addNTFSforsecureareasfn
            ' returns can only be that call's error, which is thrown to end both passes and then
            ' written back to the label by the Catch block.
            eibuildupdatepanel1Label1.Text = ""
            For Each areaname In eisecureareasbyloginname
                Dim di As New IO.DirectoryInfo(eirealpathtoroot)
                Dim aryDi As IO.DirectoryInfo() = di.GetDirectories
                Dim areafolder As IO.DirectoryInfo

                For Each areafolder In aryDi
                    If UCase(areafolder.Name) = UCase(areaname) Then
                        addNTFSforsecureareasfn(areafolder, areaname)
                        If eibuildupdatepanel1Label1.Text <> "" Then
                            Throw New Exception(eibuildupdatepanel1Label1.Text)
                        End If
                    End If
                Next

            Next

            ' Template copying runs only after every matching folder has been locked down without
            ' an error being reported.
            For Each areaname In eisecureareasbyloginname
                Dim di As New IO.DirectoryInfo(eirealpathtoroot)
                Dim aryDi As IO.DirectoryInfo() = di.GetDirectories
                Dim areafolder As IO.DirectoryInfo

                For Each areafolder In aryDi
                    If UCase(areafolder.Name) = UCase(areaname) Then
                        copytemplatefolder(areafolder, areaname)
                    End If
                Next

            Next

            If eibuildlockdownntfsandcopytemplate.Text.Contains(" - Ok") = False Then
                eibuildlockdownntfsandcopytemplate.Text += " - Ok"
            End If
            ' "Success" is set only when both passes finish, and a later exception replaces it
            ' with the error message.
            eibuildupdatepanel1Label1.Text = "Success"
        Catch ex As Exception
            eibuildupdatepanel1Label1.Text = ex.Message
        End Try
    End Sub


    Protected Sub eibuildupdate_Click(ByVal sender As Object, ByVal e As EventArgs) Handles eibuildupdate.Click
        eierrorchecksettingsfiles()
        eibuildupdateClk()
    End Sub

    Protected Sub eibuildupdateClk()
        ' eiptsi is encoded with escapehandle in its "OUT" direction before it is placed in the
        ' updater page's query string.
        Response.Redirect("eiupdater.aspx?eiptsi=" & escapehandle(eiptsi, "OUT"))
    End Sub

    Protected Sub eibuildsubmitbutton1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles eibuildsubmitbutton1.Click
        eibuildsubmitbutton1Clk()
    End Sub

End Class
