Imports System.Xml
Imports System.IO
Imports System
Imports System.Random
Imports System.Security
Imports System.Security.Permissions
Imports System.Security.Principal
Imports System.Net
Imports System.Web
Imports System.Web.Configuration
Imports System.Web.Mail
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Data
Imports System.Data.SqlClient
Imports System.Security.AccessControl
Imports System.Threading
Imports System.Security.Cryptography
Imports Microsoft
Imports Microsoft.VisualBasic

Partial Class eibody
    Inherits System.Web.UI.Page
    Dim eiver As String = "3.32" 'version here
    ''' <summary>
    ''' Accumulates key=value lines for eilayout.ini. checklayoutfiles and eilayoutchange both
    ''' append to it and nothing in the class resets it, so a write later in the same request
    ''' contains every line appended before it.
    ''' </summary>
    Dim eiwritefilecontents As String
    Dim eiresultsperpage() As String
    Dim eifilestoincludeinsearchoptions() As String
    Dim eithumbschk As Boolean = False
    Dim installed As DateTime
    Dim expires As DateTime = "1/1/1999"
    Dim OleDbConnection1 As OleDb.OleDbConnection
    ''' <summary>
    ''' Filled from the signed-in identity when the page object is constructed. Page_PreLoad turns
    ''' an empty name into "Annonymous", which EIBODYXASPX and filelist test to hide the
    ''' backend-folder link and the Edit column. EIBODYXASPX changes it to "AnnonymousLB" for
    ''' loopback clients when IP ranges are configured, and that value no longer matches the
    ''' anonymous test.
    ''' </summary>
    Dim eimyname As String = User.Identity.Name ' contains the name of the current user
    Dim eirealpath As String
    Dim eisearchcatalog As String
    Dim eilabel1 As String = ""
    Dim eivirtpathtorootitem As String
    ''' <summary>
    ''' Virtual path of the folder being shown. readsettingsfiles builds it as page folder +
    ''' defaultrootpath + eiptsi, and MapPath of it is the directory that is listed, written to and
    ''' ACL-checked by the rest of the class.
    ''' </summary>
    Dim eivirtpathtoselecteditem As String
    Dim eiframetransparency As String = ""
    Dim eidefaultrootpath As String
    Dim eidirectoriestoignore() As String
    Dim eivirtpath As String
    Dim eisettings() As String
    Dim eisettingval() As String
    Dim eisettingvar() As String
    Dim smtpsvr As New System.Net.Mail.SmtpClient
    Dim eismtpservernameoripaddress As String
    Dim eismtpserverport As String = "25"
    Dim eismtpserverusername As String
    Dim eismtpserverpassword As String
    ''' <summary>
    ''' Splitting an empty string yields one empty element, so eimailto(0) can always be read. The
    ''' upload handler treats an empty first entry as "no recipients" before checklayoutfiles has
    ''' filled the list.
    ''' </summary>
    Dim eimailto() As String = "".Split(",")
    Dim eimailfrom As String
    Dim remitemok As String = ""
    Dim einocontentpagepretext As String
    Dim einocontentpageposttext As String
    Dim eiuncrootpath As String
    ''' <summary>
    ''' Separator for ordering prefixes in folder names. A segment such as "01~News" is shown as
    ''' "News" because display code splits on this character and keeps element 1. readsettingsfiles
    ''' replaces the default with the orderingchar setting.
    ''' </summary>
    Dim eiorderingchar As String = "~"
    Dim eiiprangesallowedtoseebackendfoldersicon() As String
    Dim eiiprangesallowedtoseeeditcolumn() As String
    ''' <summary>
    ''' Per-file flag reused by thumbs and filelist. It is set to 1 before the ignore list is
    ''' scanned and dropped to 0 when the file name matches an entry case-insensitively.
    ''' </summary>
    Dim eiadditemok As Integer = 0
    Dim eihomemenuitem As String
    Dim eibookmodeon As String
    Dim eisecureareasbyloginname() As String
    Dim eierrdesc As String
    Dim eiuploadablefiles() As String
    Dim eiimagetypesforthumbs() As String
    Dim eilayout() As String
    Dim eilayoutval() As String
    Dim eilayoutvar() As String
    ''' <summary>
    ''' Requested item path. It is read from the eiptsi query value in Page_PreLoad, decoded by
    ''' escapehandle, and then normalised and checked in readsettingsfiles before it becomes part of
    ''' eivirtpathtoselecteditem.
    ''' </summary>
    Dim eiptsi As String = ""
    ''' <summary>
    ''' Uppercased page name that checkthispagename dispatches on, such as "EIBODY.ASPX" or
    ''' "EISUPPORT.ASPX".
    ''' </summary>
    Dim eithispage As String
    Dim eifilelistbackcolour1 As String = ""
    Dim eifilelistbackcolour2 As String = ""
    Dim eifilelistheadercolour As String = ""
    Dim eiuncshare As String = ""
    Dim eifilestoignore() As String
    Dim exitsub As Integer = 0
    Dim eiuncfile As Boolean
    Dim eisettings2 As String

    Dim eispecialpage As String = ""

    Protected Sub Page_PreLoad(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.PreLoad
        ' With Resume Next, any failing statement in this handler is skipped and execution carries
        ' on with the next one. The redirect and rendering branches below therefore continue even
        ' if a single step throws.
        On Error Resume Next

        eisearchcatalog = eiptsi

        ' An explicit eitp value chooses the page role, so the same class can serve several roles.
        ' For example, eitp=eisupport becomes "EISUPPORT.ASPX". Without it, the last URL segment
        ' of the request is used, uppercased.
        If Not Request.QueryString("eitp") = "" Then
            eithispage = UCase(Request.QueryString("eitp")) & ".ASPX"
        Else
            eithispage = UCase(Request.Url.Segments(Request.Url.Segments.Length - 1))
        End If


        If Not Request.QueryString("eiptsi") = "" Then
            eiptsi = Request.QueryString("eiptsi")
        Else

            ' With no eiptsi value nothing more happens in PreLoad: no settings are read and
            ' checkthispagename is not called.
            Exit Sub
        End If

        eiptsi = escapehandle(eiptsi, "in")

        ' A value containing a double backslash is treated as a file or UNC location. The file:
        ' prefixes are stripped from longest to shortest so that a longer form is not left
        ' half-removed by a shorter one. Every step also lowercases the whole value.
        If LCase(eiptsi).Contains("\\") Then
            eiptsi = LCase(eiptsi).Replace("file:///" & "\\", "")
            eiptsi = LCase(eiptsi).Replace("file:///", "")
            eiptsi = LCase(eiptsi).Replace("file://", "")
            eiptsi = LCase(eiptsi).Replace("file:/", "")
            eiptsi = LCase(eiptsi).Replace("file:" & "\\\", "")
            eiptsi = LCase(eiptsi).Replace("file:" & "\\", "")
            eiptsi = LCase(eiptsi).Replace("file:" & "\", "")

            ' A loopback client whose platform reports Vista gets the location inside an iframe on
            ' this page. Every other client gets a script that opens it through window.open
            ' instead.
            If Request.UserHostAddress.ToString = "127.0.0.1" And UCase(Request.Browser.Platform.ToString).Contains("VISTA") Then
                eibodyframediv2.Visible = True
                eibodyframediv2.Disabled = False


                eibodyhtml1.InnerHtml = "<head><title>" & HttpUtility.HtmlEncode(eiptsi) & "</title>" & vbCrLf


                eibodyhtml1.InnerHtml += "<meta http-equiv='X-UA-Compatible' content='IE=EmulateIE7'/>" & vbCrLf
                eibodyhtml1.InnerHtml += "<link href='eistyle.css' rel='stylesheet' type='text/css' />" & vbCrLf
                eibodyhtml1.InnerHtml += "</head><body id='eibodyerrorbody1'>" & vbCrLf
                eibodyhtml1.InnerHtml += "<form><div id='eihelpdiv1'>" & vbCrLf

                eibodyhtml1.InnerHtml += "<iframe id='eibodyframe1x' name='eibodyframe1x' src=" & Chr(34) & HttpUtility.HtmlEncode("file:///" & "\\" & eiptsi.Replace("/", "\")) & Chr(34) & " frameborder='0' ></iframe>" & vbCrLf
                eibodyhtml1.InnerHtml += "</div></form></body></html>" & vbCrLf
                eibodyhtml1.ID = "eibodyerrorhtml1"
                eibodyhtml1.DataBind()
            Else
                ' Rebuilds the separators as doubled backslashes. For example, "server/share/doc"
                ' has no "///" or "//", its "/" become "\", giving "server\share\doc", and each
                ' "\" is then doubled to "server\\share\\doc". The window.open steps below halve
                ' them again.
                eiptsi = eiptsi.Replace("///", "//").Replace("//", "///").Replace("/", "\").Replace("\\", "\").Replace("\", "\\")

                eibodyframediv2.Visible = True
                eibodyframediv2.Disabled = False

                eibodyhtml1.InnerHtml = "<head><title>" & HttpUtility.HtmlEncode(eiptsi) & "</title>" & vbCrLf

                eibodyhtml1.InnerHtml += "<meta http-equiv='X-UA-Compatible' content='IE=EmulateIE7'/>" & vbCrLf
                eibodyhtml1.InnerHtml += "<link href='eistyle.css' rel='stylesheet' type='text/css' />" & vbCrLf
                eibodyhtml1.InnerHtml += "</head><body id='eibodyerrorbody1'>" & vbCrLf
                eibodyhtml1.InnerHtml += "<form><div id='eihelpdiv1'>" & vbCrLf

                If Not Request.QueryString("dispdir") = "" Then
                    eibodyhtml1.InnerHtml += "<script language='JavaScript'>{window.open(" & Chr(34) & eijsstring("file:///" & "\" & eiptsi.Remove(eiptsi.LastIndexOf("\\")).Replace("\\", "\")) & Chr(34) & "," & Chr(34) & "_blank" & Chr(34) & "); }</script>"
                Else
                    eibodyhtml1.InnerHtml = "<script language='JavaScript'>{window.open(" & Chr(34) & eijsstring("file:///" & "\" & eiptsi.Replace("\\", "\")) & Chr(34) & "," & Chr(34) & "_EIBODY" & Chr(34) & "); }</script>"
                End If

                eibodyhtml1.ID = "eibodyerrorhtml1"
                eibodyhtml1.DataBind()


            End If
            Exit Sub

        End If

        If LCase(eiptsi).Contains("http") Then
            eiptsi = LCase(eiptsi).Replace("http:///", "")
            eiptsi = LCase(eiptsi).Replace("http://", "")
            eiptsi = LCase(eiptsi).Replace("http:/", "")
            If Request.UserHostAddress.ToString = "127.0.0.1" And UCase(Request.Browser.Platform.ToString).Contains("VISTA") Then
                eibodyframediv2.Visible = True
                eibodyframediv2.Disabled = False


                eibodyhtml1.InnerHtml = "<head><title>" & HttpUtility.HtmlEncode(eiptsi) & "</title>" & vbCrLf


                eibodyhtml1.InnerHtml += "<meta http-equiv='X-UA-Compatible' content='IE=EmulateIE7'/>" & vbCrLf
                eibodyhtml1.InnerHtml += "<link href='eistyle.css' rel='stylesheet' type='text/css' />" & vbCrLf
                eibodyhtml1.InnerHtml += "</head><body id='eibodyerrorbody1'>" & vbCrLf
                eibodyhtml1.InnerHtml += "<form><div id='eihelpdiv1'>" & vbCrLf

                eibodyhtml1.InnerHtml += "<iframe id='eibodyframe1x' name='eibodyframe1x' src=" & Chr(34) & HttpUtility.HtmlEncode("http://" & eiptsi) & Chr(34) & " frameborder='0' ></iframe>" & vbCrLf
                eibodyhtml1.InnerHtml += "</div></form></body></html>" & vbCrLf
                eibodyhtml1.ID = "eibodyerrorhtml1"
                eibodyhtml1.DataBind()
            Else
                eibodyframediv2.Visible = True
                eibodyframediv2.Disabled = False

                eibodyhtml1.InnerHtml = "<head><title>" & HttpUtility.HtmlEncode(eiptsi) & "</title>" & vbCrLf

                eibodyhtml1.InnerHtml += "<meta http-equiv='X-UA-Compatible' content='IE=EmulateIE7'/>" & vbCrLf
                eibodyhtml1.InnerHtml += "<link href='eistyle.css' rel='stylesheet' type='text/css' />" & vbCrLf
                eibodyhtml1.InnerHtml += "</head><body id='eibodyerrorbody1'>" & vbCrLf
                eibodyhtml1.InnerHtml += "<form><div id='eihelpdiv1'>" & vbCrLf
                ' The state of the redirect-to-new-window box decides between opening the address
                ' in a new window and redirecting this frame. Both branches of the quote test
                ' below produce the same script.
                If Me.CheckBox5.Checked = True Then

                    If eiptsi.Contains("'") Then


                        eibodyhtml1.InnerHtml = "<script language='JavaScript'>{window.open(" & Chr(34) & eijsstring("http://" & eiptsi) & Chr(34) & "," & Chr(34) & "_blank" & Chr(34) & "); }</script>"

                    Else
                        eibodyhtml1.InnerHtml = "<script language='JavaScript'>{window.open(" & Chr(34) & eijsstring("http://" & eiptsi) & Chr(34) & "," & Chr(34) & "_blank" & Chr(34) & "); }</script>"
                    End If
                Else


                    Dim eiredirecturi As Uri = Nothing
                    If Uri.TryCreate("http://" & eiptsi, UriKind.Absolute, eiredirecturi) AndAlso eiredirecturi.Host = LCase(Request.Url.Host) Then
                        Response.Redirect("http://" & eiptsi)
                    Else
                        Response.Redirect("eierror.aspx?error=accessdenied&eitp=" & Request.QueryString("eitp") & "&eiptsi=" & Server.UrlEncode(Request.QueryString("eiptsi")))
                    End If

                End If


                eibodyhtml1.InnerHtml += "</div></form></body>" & vbCrLf
                eibodyhtml1.ID = "eibodyerrorhtml1"
                eibodyhtml1.DataBind()

            End If
            Exit Sub

        End If

        If Not Request.QueryString("eisettings") = "" Then
            eisettings2 = Request.QueryString("eisettings")
        End If

        ' Testing with = "" already covers Nothing in VB. The name "Annonymous" is the literal
        ' that the later visibility checks compare against.
        If eimyname = "" Or eimyname Is Nothing Then
            eimyname = "Annonymous"
        End If

        ' On first load the search text is restored from session and the page role is dispatched.
        ' A postback only reloads settings so that event handlers such as
        ' eibodysubmit1_ServerClick have configuration; those handlers call checkthispagename
        ' themselves when they need the full page rebuilt.
        If Not IsPostBack Then
            If eisearchvalue1.Text = "" Then
                eisearchvalue1.Text = Session("eisearchval")
            End If

            checkthispagename()

        Else
            readsettingsfiles()
        End If

    End Sub
    ''' <summary>
    ''' Central dispatcher. It first hides every panel, then runs the builder for the role in
    ''' eithispage, which re-enables only what that role needs. checkcontent re-enters it with
    ''' "EIERROR.ASPX" to swap a page with nothing to show for the no-content message. Unknown roles
    ''' only hide everything and data-bind.
    ''' </summary>
    Private Sub checkthispagename()

        eihelpdiv1.Disabled = True
        eihelpdiv1.Visible = False

        eihelptext1.Enabled = False
        eihelptext1.Visible = False

        eibodypanel1.Visible = False
        eibodypanel1.Enabled = False

        eibodyframediv1.Disabled = True
        eibodyframediv1.Visible = False

        eibodyframediv2.Disabled = True
        eibodyframediv2.Visible = False

        eisupportdiv1.Disabled = True
        eisupportdiv1.Visible = False

        eibardiv1.Disabled = True
        eibardiv1.Visible = False

        ' The body page needs settings (paths, colours, ignore lists) before EIBODYASPX can read
        ' layout files and list content, so readsettingsfiles must run first.
        If eithispage = "EIBODY.ASPX" Then

            readsettingsfiles()
            If exitsub = 1 Then
                exitsub = 0
                Exit Sub
            End If

            If exitsub = 1 Then
                exitsub = 0
                Exit Sub
            End If
            EIBODYASPX()

            eibodyframediv2.ID = "eibodyframediv2body"
            eibodyframe1.ID = "eibodyframe1body"
            eibardiv1.Visible = False
            eibardiv2.Visible = False
            eibardiv3.Visible = False
            eibardiv4.Visible = False

        ElseIf eithispage = "EIBODYX.ASPX" Then


            ' Renaming the shared controls changes the ids they render with, so each role produces
            ' its own set of element ids from the same markup.
            eibodyhtml1.ID = "eibodyxhtml1"
            eibodybody1.ID = "eibodyxbody1"
            eibodyform1.ID = "eibodyxform1"
            eibodydiv1.ID = "eibodyxdiv1"

            eibodyframe1.DataBind()
            readsettingsfiles()

            If exitsub = 1 Then
                exitsub = 0
                Exit Sub
            End If

            If exitsub = 1 Then
                exitsub = 0
                Exit Sub
            End If
            EIBODYXASPX()
        ElseIf eithispage = "EISUPPORT.ASPX" Then
            eibodyhtml1.ID = "eibodysupporthtml1"
            eibodybody1.ID = "eibodysupportbody1"
            eibodyform1.ID = "eibodysupportform1"
            eibodydiv1.ID = "eibodysupportdiv1"
            readsettingsfiles()
            If exitsub = 1 Then
                exitsub = 0
                Exit Sub
            End If
            EISUPPORTASPX()

            eibardiv1.Visible = False
            eibardiv2.Visible = False
            eibardiv3.Visible = False
            eibardiv4.Visible = False

        ElseIf eithispage = "EIERROR.ASPX" Then
            eibodyhtml1.ID = "eibodyerrorhtml1"
            eibodybody1.ID = "eibodyerrorbody1"
            eibodyform1.ID = "eibodyerrorform1"
            eibodydiv1.ID = "eibodyerrordiv1"
            EIERRORASPX()
            Me.DataBind()
            eibardiv1.Visible = False
            eibardiv2.Visible = False
            eibardiv3.Visible = False
            eibardiv4.Visible = False

            Exit Sub

        End If

        Me.Page.DataBind()


    End Sub

    ''' <summary>
    ''' Builds the search frame address and leaves it in Session("bodyframe1"), which
    ''' eibodyframediv2.DataBind picks up. A lone "*" is treated as an empty search. A double quote
    ''' anywhere makes it a phrase search, and the quotes are stripped from the value that is sent.
    ''' </summary>
    Protected Sub eisearchbutton1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles eisearchbutton1.Click

        If eisearchvalue1.Text = "*" Then
            eisearchvalue1.Text = ""
        End If

        Session("eisearchval") = eisearchvalue1.Text


        Dim eisearchphrase As Boolean = False


        If eisearchvalue1.Text.Contains(Chr(34)) Then
            eisearchphrase = True

        End If

        Dim eisearchareatext As String = ""
        ' If several areas are selected, the last selected one in list order wins, both for the
        ' query and for the remembered session value.
        For Each eisearchareaitem As ListItem In eisearchbar3listbox1.Items
            If eisearchareaitem.Selected Then
                eisearchareatext = eisearchareaitem.Text
                Session("eisearcharea") = eisearchareaitem.Text
            End If
        Next
        ' For example, searching for "budget" in the area "This Area only" with the checkbox off
        ' gives
        ' "eisearch.aspx?page=1&searchcheck1=False&searchvalue=budget&phrase=False&limitext=*&eiptsi=...&frombody=true&area=This
        ' Area only". The Boolean values are concatenated as "True"/"False".
        Session("bodyframe1") = "eisearch.aspx?page=1&searchcheck1=" & eisearchcheckbox1.Checked & "&searchvalue=" & eisearchvalue1.Text.Replace(Chr(34), "") & "&phrase=" & eisearchphrase & "&limitext=" & eisearchdropdown1.SelectedValue & "&eiptsi=" & escapehandle(eiptsi, "OUT") & "&frombody=true&area=" & eisearchareatext
        eibodyframediv2.DataBind()

    End Sub
    ''' <summary>
    ''' Converts item paths between their query-string form ("IN") and their plain form ("OUT"). An
    ''' empty or Nothing value falls back to the home menu item. Both directions capitalise the
    ''' first letter of each segment, so paths come out capitalised whatever case the caller sent.
    ''' </summary>
    Private Function escapehandle(ByVal eiptsiescapehandle As String, ByVal escapehandleio As String) As String


        If eiptsiescapehandle = "" Then
            eiptsiescapehandle = eihomemenuitem
        End If


        If eiptsiescapehandle Is Nothing Then
            eiptsiescapehandle = eihomemenuitem
        End If


        ' For example, "news%2Fsports%20day" is first capitalised on "%2F" to
        ' "News%2FSports%20day%2F". eicapitalise's trailing trim only removes "/", so the extra
        ' "%2F" stays until it is decoded to "News/Sports day/". The slash trim that follows the
        ' decoding removes it.
        If UCase(escapehandleio) = "IN" Then

            eiptsiescapehandle = eicapitalise(eiptsiescapehandle, "%2F")
            eiptsiescapehandle = eiptsiescapehandle.Replace("%26", "&")
            eiptsiescapehandle = eiptsiescapehandle.Replace("%2F", "/")
            eiptsiescapehandle = eiptsiescapehandle.Replace("%5C", "\")
            eiptsiescapehandle = eiptsiescapehandle.Replace("%20", " ")
            ' "%2520" contains no "%20" substring, so it survives the previous replacement and is
            ' decoded to a space here.
            eiptsiescapehandle = eiptsiescapehandle.Replace("%2520", " ")
            eiptsiescapehandle = eiptsiescapehandle.Replace("%7E", "~")
            eiptsiescapehandle = eiptsiescapehandle.TrimEnd(Chr(47))


        End If

        If UCase(escapehandleio) = "OUT" Then

            ' Here "//" is replaced before "/", so a doubled slash collapses into one "%2F". For
            ' example, "a//b" is capitalised to "A//B" and then escaped to "A%2FB".
            eiptsiescapehandle = eicapitalise(eiptsiescapehandle, "/")
            eiptsiescapehandle = eiptsiescapehandle.TrimEnd(Chr(47))
            eiptsiescapehandle = eiptsiescapehandle.Replace("&", "%26")
            eiptsiescapehandle = eiptsiescapehandle.Replace("\", "%5C")
            eiptsiescapehandle = eiptsiescapehandle.Replace("//", "%2F")
            eiptsiescapehandle = eiptsiescapehandle.Replace("/", "%2F")
            eiptsiescapehandle = eiptsiescapehandle.Replace(" ", "%20")
            eiptsiescapehandle = eiptsiescapehandle.Replace("~", "%7E")
            eiptsiescapehandle = eiptsiescapehandle.Replace("%2520", "%20")


        End If

        ' Strips leading and trailing null characters from the result in both directions.
        eiptsiescapehandle = eiptsiescapehandle.Trim(vbNullChar)
        Return eiptsiescapehandle


    End Function

    Private Function eijsstring(ByVal eivalue As String) As String
        Dim eibuilder As New System.Text.StringBuilder
        For Each eichar As Char In eivalue
            If (eichar >= "a"c AndAlso eichar <= "z"c) OrElse (eichar >= "A"c AndAlso eichar <= "Z"c) OrElse (eichar >= "0"c AndAlso eichar <= "9"c) OrElse "/:.-_~%?=#@+,;".IndexOf(eichar) >= 0 Then
                eibuilder.Append(eichar)
            Else
                eibuilder.Append("\u" & Convert.ToInt32(eichar).ToString("x4"))
            End If
        Next
        Return eibuilder.ToString()
    End Function

    Private Sub EIBODYASPX()

        checkcontent()

    End Sub

    Protected Sub eibardiv4applybutton1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles eibardiv4applybutton1.Click
        ' Layout changes are saved only for a user whose identity has write rights on the selected
        ' folder or on eisettings.ini in the page folder.
        If caniaccessdir(MapPath(eivirtpathtoselecteditem), 1) Or caniaccessfile(MapPath("eisettings.ini"), 1) Then
            eilayoutchange()
        End If
    End Sub

    Private Sub eilayoutchange()

        If textbox1.Text = "" Then
            textbox1.Text = "http://"
        End If

        If textbox1.Text = "0" Then


            textbox1.Text = "http://"

        End If



        eiwritefilecontents += "leftframeoff=" & CheckBox1.Checked & vbCrLf
        eiwritefilecontents += "filelistoff=" & CheckBox2.Checked & vbCrLf
        eiwritefilecontents += "thumbson=" & CheckBox3.Checked & vbCrLf
        eiwritefilecontents += "showupload=" & CheckBox4.Checked & vbCrLf
        eiwritefilecontents += "redirecttonewwindow=" & CheckBox5.Checked & vbCrLf
        eiwritefilecontents += "redirectto=" & Me.textbox1.Text & vbCrLf
        eiwritefilecontents += "mailfrom=" & Me.textbox3.Text & vbCrLf
        eiwritefilecontents += "mailto=" & Me.textbox2.Text & vbCrLf


        IO.File.WriteAllText(MapPath(eivirtpathtoselecteditem) & "\eilayout.ini", eiwritefilecontents)



    End Sub

    ''' <summary>
    ''' Builds the top bar: search controls, catalog list, area and admin options, the support link
    ''' and the backend-folder link. The frame address is left in Session("bodyframe1") for the body
    ''' page. The client handlers end in "return false" so the buttons run script without posting
    ''' back.
    ''' </summary>
    Private Sub EIBODYXASPX()


        eibardiv1.Disabled = False
        eibardiv1.Visible = True
        eibodyframediv2.Visible = True
        eibodyframediv2.Disabled = False


        eisearchbutton2.Attributes.Add("OnClick", "eisetsearchvalfromadv(); return false;")
        eisearchbutton3.Attributes.Add("OnClick", "eisetsearchvalfromadv2(); return false;")
        eisearchbutton1adv.Attributes.Add("OnClick", "eibardiv2heightadj(); return false;")
        eisearchbuttonclear.Attributes.Add("OnClick", "eiclearadvsearch(); return false;")
        eisearchbutton1cats.Attributes.Add("OnClick", "eibardiv3heightadj(); return false;")


        ' The file-type list is only filled on first load. On postbacks the items come back from
        ' view state, and adding them again would duplicate them.
        If Not IsPostBack Then

            eisearchdropdown1.Items.Add("*")
            eisearchdropdown1.Items.Add("*List")
            For Each eifilestoincludeinsearchoption In eifilestoincludeinsearchoptions
                eisearchdropdown1.Items.Add(LCase(eifilestoincludeinsearchoption))
            Next

        End If


        ' Admin level: "99" means none, "1" means write access to the selected folder, and "2"
        ' means write access to eisettings.ini. The level 2 check runs second, so it wins when
        ' both apply.
        Dim advadminok As String = "99"


        checklayoutfiles(MapPath(eivirtpathtoselecteditem))

        If Me.caniaccessdir(MapPath(eivirtpathtoselecteditem), 1) = True Then
            advadminok = "1"
        End If
        If Me.caniaccessfile(MapPath("eisettings.ini"), 1) = True Then
            advadminok = "2"
        End If

        Dim eibardiv4teststring As String

        If Not advadminok = "99" Then
            eiareaoptionsbarbutton1.Visible = True
            eionlineguidesbarbutton1.Visible = True
            ' The panel height is parsed by cutting at the first "p". For example, "120px" gives
            ' "120", which is converted to an Integer.
            eibardiv4teststring = eibardiv4.Style("height").Split("p")(0)

            Dim eibardiv4testint As Integer = eibardiv4teststring

            eionlineguidesbarbutton1.Attributes.Add("OnClick", "window.open(" & Chr(34) & "http://www.vendor.example/Intranet_Content/E~Support/Documentation/Document%20Owners%20Guide/default.htm#Backend" & Chr(34) & "); return false;")
            eiareaoptionsbarbutton1.Attributes.Add("OnClick", "eibardiv4heightadj(); return false;")
            eibardiv4applybutton1.Attributes.Add("OnClick", "eibardiv4heightadj();")

        Else
            ' Users without admin rights lose the admin buttons, so the search controls are moved
            ' right by fixed offsets to close the gap.
            eisearchvalue1.Style("right") = "273px"
            eisearchbutton1.Style("right") = "222px"
            eisearchbutton1cats.Style("right") = "161px"
            eisearchbutton1adv.Style("right") = "120px"
            eibardiv3.Style("right") = "141px"
            eibardiv2.Style("right") = "70px"

        End If

        ' Level 2 admins get a different handler on the guides button and a button that opens
        ' eibuild.aspx in admin mode for the home item.
        If advadminok = "2" Then
            eionlineguidesbarbutton1.Attributes.Add("OnClick", "window.open(" & Chr(34) & "http://www.vendor.example/eidefault.aspx?eiptsi=e%7ESupport%2FDocumentation" & Chr(34) & "); return false;")

            eiadvadminoptionsbarbutton1.Attributes.Add("OnClick", "eibardiv4heightadj();window.open(" & Chr(34) & "eibuild.aspx?eiadmin=true&eiptsi=" & escapehandle(eihomemenuitem, "OUT") & "&frombody=true" & Chr(34) & "); return false;")

            eiadvadminoptionsbarbutton1.Visible = True
            eibardiv4applybutton1.Style("left") = "20px"

        End If

        If Not IsPostBack Then

            Try
                ' Lists Windows Indexing Service catalogs from the registry. A catalog is shown
                ' when the first comma-separated field of a scope value equals the page folder's
                ' name + "Cat" + "RootScope". For example, for a folder named "Intranet" it must
                ' be "IntranetCatRootScope". The catalog named "IntranetCat" itself becomes the
                ' selected "All Intranet Areas" entry, followed by a "This Area only" item.
                If My.Computer.Registry.LocalMachine.OpenSubKey("SYSTEM\CurrentControlSet\Control\ContentIndex\Catalogs\").GetSubKeyNames Is Nothing = False Then

                    Dim eiciad1 As New CIODMLib.AdminIndexServer

                    Dim eicatscopes() As String
                    Dim eitotalheight As Integer

                    eisearchbar3listbox1.Items.Clear()
                    Dim eicataddname As String = My.Computer.FileSystem.GetDirectoryInfo(MapPath(".")).Name & "Cat"

                    For Each eicatname1 In My.Computer.Registry.LocalMachine.OpenSubKey("SYSTEM\CurrentControlSet\Control\ContentIndex\Catalogs\").GetSubKeyNames


                        For Each eicatscopevaluename In My.Computer.Registry.LocalMachine.OpenSubKey("SYSTEM\CurrentControlSet\Control\ContentIndex\Catalogs\" & eicatname1 & "\Scopes").GetValueNames



                            eicatscopes = My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\SYSTEM\CurrentControlSet\Control\ContentIndex\Catalogs\" & eicatname1 & "\Scopes", eicatscopevaluename, Nothing).Split(",")

                            If eicatname1 <> "" Then
                                If eicatscopes(0) = eicataddname & "RootScope" Then
                                    eisearchbar3listbox1.Items.Add(eicatname1)
                                    If eicatname1 = eicataddname Then
                                        eisearchbar3listbox1.Items.FindByText(eicatname1).Selected = "True"
                                        eisearchbar3listbox1.Items.FindByText(eicatname1).Text = "All Intranet Areas"
                                        Dim eicatnamedefault As New ListItem
                                        eicatnamedefault.Text = "This Area only"
                                        eisearchbar3listbox1.Items.Add(eicatnamedefault)
                                    End If
                                    ' VB adds the numeric string to the Integer before the "px" is
                                    ' appended. For example, a height of "100px" gives 100 + "12"
                                    ' = 112 and then "112px". The panel grows by one list row for
                                    ' every catalog that is added.
                                    eitotalheight = eibardiv3.Style("height").Split("p")(0)
                                    eibardiv3.Style("height") = eitotalheight + "12" & "px"
                                    eisearchbar3listbox1.Rows += 1

                                End If

                            End If

                        Next
                    Next
                    ' With no matching catalogs, or no catalogs key at all, the search box and its
                    ' buttons are hidden and the list shows "No Locations".
                    If eisearchbar3listbox1.Items.Count < 1 Then

                        eisearchbar3listbox1.Items.Add("No Locations")
                        eisearchvalue1.Visible = False
                        eisearchbutton1.Visible = False
                        eisearchbutton1adv.Visible = False
                        eisearchbutton1cats.Visible = False

                    End If

                Else
                    eisearchbar3listbox1.Items.Add("No Locations")
                    eisearchvalue1.Visible = False
                    eisearchbutton1.Visible = False
                    eisearchbutton1adv.Visible = False
                    eisearchbutton1cats.Visible = False


                End If
                eisearchbutton1.Enabled = True
                eisearchvalue1.Enabled = True


            Catch ex As Exception

                eisearchbutton1.Enabled = False
                eisearchvalue1.Enabled = False
                eisearchbutton1adv.Enabled = False
                eisearchbutton1cats.Enabled = False
            End Try
        End If


        If Session("eisearcharea") <> "" Then
            eisearchbar3listbox1.SelectedValue = Session("eisearcharea")
        End If

        eibefolders.Disabled = True
        eibefolders.Visible = False

        ' When the left frame is off, this bar shows the current date and time, and the trial
        ' label moves right to make room.
        If Request.QueryString("leftoff") = "true" Then
            eitimedate1.InnerHtml = DateTime.Now.ToLongDateString & " " & DateTime.Now.ToShortTimeString

            eitrial1.Style("left") = "250px"

        Else
            eitimedate1.InnerHtml = ""


        End If


        eisupportinfo1.InnerText = "Support Info"
        eisupportinfo1.HRef = "eibody.aspx?eitp=eisupport&eiptsi=" & escapehandle(eiptsi, "OUT")

        Dim eibackendfoldersiconok As String = "1"

        If Not eiiprangesallowedtoseebackendfoldersicon(0) = "" Then

            ' Loopback clients skip the range test and keep "1". Their name is also changed, so
            ' the anonymous check below does not hide the link from them.
            If Request.UserHostAddress = "127.0.0.1" Then
                eimyname = "AnnonymousLB"
            Else

                For Each eiserveriprange1 As String In eiiprangesallowedtoseebackendfoldersicon
                    Dim eiserveriprange As String() = eiserveriprange1.Split(".")
                    Dim eiuseriprange As String() = Request.UserHostAddress.Split(".")


                    Dim eiipcounterx1 As Integer

                    For eiipcounterx1 = 0 To UBound(eiserveriprange)

                        If eiserveriprange(eiipcounterx1) = eiuseriprange(eiipcounterx1) Then
                            eibackendfoldersiconok = "1"
                            If eiipcounterx1 = UBound(eiserveriprange) Then
                                GoTo eibackendipcheckdone
                            End If
                        Else
                            eibackendfoldersiconok = "0"
                            Exit For

                        End If
                    Next


                Next

            End If

        End If
eibackendipcheckdone:

        If Not eiiprangesallowedtoseebackendfoldersicon(0) = "" Then

            ' A first range of "all" (any case) grants the link whatever the range comparison
            ' found.
            If UCase(eiiprangesallowedtoseebackendfoldersicon(0)) = UCase("all") Then
                eibackendfoldersiconok = "1"

            End If

        End If

        If eimyname = "Annonymous" Then
            eibackendfoldersiconok = "0"
        End If

        ' The link also requires a configured share (uncshare not "0") and write rights on the
        ' selected folder. It points at the UNC root, with the item path appended unless the item
        ' is the home item.
        If eibackendfoldersiconok = "1" And Not eiuncshare = "0" Then
            If caniaccessdir(MapPath(eivirtpathtoselecteditem), 1) Then

                If UCase(eiptsi) <> UCase(eihomemenuitem) Then
                    eibefolders.HRef = "file:///" & eiuncrootpath & eiptsi
                Else
                    eibefolders.HRef = "file:///" & eiuncrootpath
                End If


                eibefolders.Target = "_blank"
                eibefolders.Disabled = False
                eibefolders.Visible = True
            End If
        End If

        ' The body frame shows this same item in the "eibody" role; eibodyframe1.DataBind picks
        ' the address up from session.
        Session("bodyframe1") = "eibody.aspx?eitp=eibody&eiptsi=" & escapehandle(eiptsi, "OUT")
        eitrial1.InnerHtml = Session("eitrialstatus")
        eibodyframe1.DataBind()

    End Sub

    ''' <summary>
    ''' Uppercases the first character of each segment and appends the separator after every
    ''' segment, then trims only trailing "/". For example, "news/sports" gives "News/Sports/" and
    ''' then "News/Sports". With a separator such as "%2F", the trailing separator is left for the
    ''' caller to remove.
    ''' </summary>
    Public Function eicapitalise(ByVal eistring1 As String, ByVal splitchar As String) As String

        Dim eicapitalisetemp As String = ""

        For Each eisplititem As String In eistring1.Split(New String() {splitchar}, StringSplitOptions.None)

            eistring1 = UCase(Left(eisplititem, 1)) & Mid(eisplititem, 2)
            eicapitalisetemp = eicapitalisetemp & eistring1 & splitchar

        Next
        eicapitalisetemp = eicapitalisetemp.TrimEnd(Chr(47))

        Return eicapitalisetemp


    End Function

    Private Sub EISUPPORTASPX()
        eisupportdiv1.Disabled = False
        eisupportdiv1.Visible = True
        eihelpdiv1.Disabled = True
        eihelpdiv1.Visible = False


        eisupportlabel1build()

    End Sub

    Private Sub EIBODYFILELISTASPX()

        If UCase(eilabel1).IndexOf(UCase(eimyname).Replace("\", "/")) > 0 Then
            eilabel1 = eilabel1.Remove(UCase(eilabel1).IndexOf(UCase(eimyname).Replace("\", "/"))).Trim(Chr(47))
        End If

        eibodyframediv1label1.Text = eilabel1.Replace("/", " > ").TrimEnd(Chr(62))


    End Sub
    Private Sub EIERRORASPX()

        ' The description comes from the eierrdesc query value, is uppercased, and is HTML-encoded
        ' before display.
        If Not Request.QueryString("eierrdesc") = "" Then
            eierrdesc = UCase(Request.QueryString("eierrdesc"))

        End If

        eihelptext1.Text = HttpUtility.HtmlEncode(eierrdesc)

        eihelptext1.Enabled = True
        eihelptext1.Visible = True
        eihelpdiv1.Disabled = False
        eihelpdiv1.Visible = True
        eibodyframediv1.Disabled = True
        eibodyframediv1.Visible = False
        eibodyframediv2.Disabled = True
        eibodyframediv2.Visible = False
        eihelptext1.DataBind()
        eihelpdiv1.DataBind()
        Me.DataBind()

    End Sub
    ''' <summary>
    ''' Loads the folder's eilayout.ini into the layout controls and then writes it back with a full
    ''' set of keys. Resume Next makes any failing lookup or read leave the control with its current
    ''' value. For example, a file holding only "thumbson=True" comes back with all six keys, the
    ''' others taking the controls' existing values.
    ''' </summary>
    Private Sub checklayoutfiles(ByVal eilayoutdir As String)
        On Error Resume Next

        eilayout = IO.File.ReadAllLines(eilayoutdir & "\eilayout.ini")

        ' An empty file is seeded with the placeholder line "1and1=2", so the key and value arrays
        ' are never empty when they are searched.
        If eilayout.GetLength(0) < 1 Then
            If caniaccessfile(MapPath(eivirtpathtoselecteditem) & "\eilayout.ini", 1) Then
                My.Computer.FileSystem.WriteAllText(MapPath(eivirtpathtoselecteditem) & "\eilayout.ini", "1and1=2", False)
                eilayout = IO.File.ReadAllLines(eilayoutdir & "\eilayout.ini")

            End If

        End If

        ' Array.BinarySearch below needs eilayoutvar in sorted order. Sorting the whole lines is
        ' what orders the keys, because each line starts with its key.
        Array.Sort(eilayout)

        ReDim eilayoutvar(UBound(eilayout))
        ReDim eilayoutval(UBound(eilayout))

        For eilayoutcounter = LBound(eilayout) To UBound(eilayout)
            On Error Resume Next
            Dim eilayout1() As String = eilayout(eilayoutcounter).Split("=")
            eilayoutvar(eilayoutcounter) = eilayout1(0)
            eilayoutval(eilayoutcounter) = eilayout1(1)
            For eilayoutcounter2 = LBound(eilayout1) + 2 To UBound(eilayout1)
                'uses incase has more than 1 = after it
                eilayoutval(eilayoutcounter) += "=" & eilayout1(eilayoutcounter2)
            Next
        Next


        ' A missing key makes BinarySearch return a negative index. Indexing with it raises an
        ' error that Resume Next skips, so the checkbox keeps its current state.
        If Not eilayoutval(Array.BinarySearch(eilayoutvar, "leftframeoff")) Is Nothing Then
            CheckBox1.Checked = eilayoutval(Array.BinarySearch(eilayoutvar, "leftframeoff"))
        End If

        eiwritefilecontents += "leftframeoff=" & CheckBox1.Checked & vbCrLf

        If Not eilayoutval(Array.BinarySearch(eilayoutvar, "filelistoff")) Is Nothing Then
            CheckBox2.Checked = eilayoutval(Array.BinarySearch(eilayoutvar, "filelistoff"))
        End If

        eiwritefilecontents += "filelistoff=" & CheckBox2.Checked & vbCrLf

        If Not eilayoutval(Array.BinarySearch(eilayoutvar, "thumbson")) Is Nothing Then
            CheckBox3.Checked = eilayoutval(Array.BinarySearch(eilayoutvar, "thumbson"))
        End If

        eiwritefilecontents += "thumbson=" & CheckBox3.Checked & vbCrLf

        If Not eilayoutval(Array.BinarySearch(eilayoutvar, "showupload")) Is Nothing Then
            CheckBox4.Checked = eilayoutval(Array.BinarySearch(eilayoutvar, "showupload"))
        End If

        eiwritefilecontents += "showupload=" & CheckBox4.Checked & vbCrLf

        If Not eilayoutval(Array.BinarySearch(eilayoutvar, "redirecttonewwindow")) Is Nothing Then
            CheckBox5.Checked = eilayoutval(Array.BinarySearch(eilayoutvar, "redirecttonewwindow"))
        End If

        eiwritefilecontents += "redirecttonewwindow=" & CheckBox5.Checked & vbCrLf


        If Not eilayoutval(Array.BinarySearch(eilayoutvar, "redirectto")) Is Nothing Then
            textbox1.Text = eilayoutval(Array.BinarySearch(eilayoutvar, "redirectto"))
        End If

        If textbox1.Text = "" Then
            textbox1.Text = "http://"
        End If
        If textbox1.Text = "0" Then

            textbox1.Text = "http://"

        End If

        eiwritefilecontents += "redirectto=" & textbox1.Text & vbCrLf

        ' Split never returns Nothing, so whenever the key exists the recipient box and eimailto
        ' are both filled from it.
        If Not eilayoutval(Array.BinarySearch(eilayoutvar, "mailto")).Split(",") Is Nothing Then
            textbox2.Text = eilayoutval(Array.BinarySearch(eilayoutvar, "mailto"))
            eimailto = eilayoutval(Array.BinarySearch(eilayoutvar, "mailto")).Split(",")
        End If

        ' An empty recipient setting is replaced by the single entry "0", and the box is cleared.
        If eimailto(0) = "" Then
            textbox2.Text = ""
            eimailto = "0".Split(",")

        End If

        eiwritefilecontents += "mailto=" & textbox2.Text & vbCrLf

        If Not eilayoutval(Array.BinarySearch(eilayoutvar, "mailfrom")) Is Nothing Then
            textbox3.Text = eilayoutval(Array.BinarySearch(eilayoutvar, "mailfrom"))
        End If
        eimailfrom = textbox3.Text

        If textbox3.Text = "" Then
            textbox3.Text = ""

        End If

        eiwritefilecontents += "mailfrom=" & textbox3.Text & vbCrLf

        ' The normalised file is written back only when the user's identity has write rights on
        ' the folder. Otherwise the controls still show the values that were read.
        If caniaccessdir(eilayoutdir, 1) Then
            IO.File.WriteAllText(eilayoutdir & "\eilayout.ini", eiwritefilecontents)
        End If

        On Error GoTo 0

    End Sub

    Private Sub checkcontent()


        checklayoutfiles(MapPath(eivirtpathtoselecteditem))




        If UCase(textbox1.Text) <> UCase("http://") Then
            ' In new-window mode, the script and a fallback "here" link are written into the page.
            ' Otherwise the address is loaded in an iframe. The address is HTML-encoded for
            ' attributes and passed through eijsstring for the script.
            If Me.CheckBox5.Checked = True Then
                eibodyhtml1.InnerHtml = "<head><title>" & HttpUtility.HtmlEncode(eiptsi) & "</title>" & vbCrLf

                eibodyhtml1.InnerHtml += "<meta http-equiv='X-UA-Compatible' content='IE=EmulateIE7'/>" & vbCrLf
                eibodyhtml1.InnerHtml += "<link href='eistyle.css' rel='stylesheet' type='text/css' />" & vbCrLf
                eibodyhtml1.InnerHtml += "</head><body id='eibodyerrorbody1'><form>" & vbCrLf


                eibodyhtml1.InnerHtml += "<script language='JavaScript'>{window.open(" & Chr(34) & eijsstring(textbox1.Text.Replace("\\", "\")) & Chr(34) & "," & Chr(34) & "_blank" & Chr(34) & "); }</script>"
                eibodyhtml1.InnerHtml += "<div id='eiredirectdiv1' style='font-size:larger;' ><b><span id='eiredirecttext'><BR /><BR /><BR />A new window with the relevant content should have opened, if not click <a style='font-decoration:underline' href=" & Chr(34) & HttpUtility.HtmlEncode(textbox1.Text) & Chr(34) & " target=" & Chr(34) & "_blank" & Chr(34) & " >here</a></b></span></div>"
                eibodyhtml1.InnerHtml += "</form></body>" & vbCrLf
                eibodyhtml1.ID = "eibodyerrorhtml1"
                eibodyhtml1.DataBind()
            Else


                eibodyframediv2.Disabled = False

                eibodyhtml1.InnerHtml = "<head><title>" & HttpUtility.HtmlEncode(eiptsi) & "</title>" & vbCrLf

                eibodyhtml1.InnerHtml += "<meta http-equiv='X-UA-Compatible' content='IE=EmulateIE7'/>" & vbCrLf
                eibodyhtml1.InnerHtml += "<link href='eistyle.css' rel='stylesheet' type='text/css' />" & vbCrLf
                eibodyhtml1.InnerHtml += "</head><body id='eibodyerrorbody1'>" & vbCrLf
                eibodyhtml1.InnerHtml += "<form><div id='eihelpdiv1'>" & vbCrLf

                eibodyhtml1.InnerHtml += "<iframe id='eibodyframe1x' name='eibodyframe1x' src='" & HttpUtility.HtmlEncode(textbox1.Text) & "' frameborder='0' ></iframe>" & vbCrLf
                eibodyhtml1.InnerHtml += "</div></form></body></html>" & vbCrLf
                eibodyhtml1.ID = "eibodyerrorhtml1"
                eibodyhtml1.DataBind()

            End If
            eibodyframediv1.Visible = True
            eibodyframediv1.Disabled = False
            eibodyframediv1.DataBind()


            Exit Sub
        End If

        Dim eiskipfilelistpagex As String = "1"
        Dim eidefaulttextfilefound As String = ""

        ' Every extension is checked and the last one found wins. For example, if both default.htm
        ' and default.pdf exist, "htm" comes later in the list and is used. The frame then loads
        ' that file directly.
        For Each eidefaultfileitem As String In "pdf,txt,xml,htm,html,php".Split(",")

            If My.Computer.FileSystem.FileExists(MapPath(eivirtpathtoselecteditem) & "\default." & eidefaultfileitem) Then
                eidefaulttextfilefound = eidefaultfileitem
            End If
        Next
        If Not eidefaulttextfilefound = "" Then

            Session("bodyframe1") = eivirtpathtoselecteditem & "/default." & eidefaulttextfilefound

            eibodyhtml1.ID = "eibodyzhtml1"

            eibodyframediv2.Disabled = False
            eibodyframediv2.Visible = True
            eibodyframediv2.DataBind()
        Else

            Dim eidinfocheckifdircontainsfiles As New System.IO.DirectoryInfo(MapPath(eivirtpathtoselecteditem) & "/")

            ' The file list runs only when the folder has files and the list is not switched off.
            ' If filelist reports that only ignored files exist, the list panel stays hidden and
            ' the page can still fall through to the no-content message.
            If eidinfocheckifdircontainsfiles.GetFiles.Length > 0 Then

                If Not CheckBox2.Checked = True Then
                    filelist()

                    If Not UCase(remitemok) = UCase("onlyignoredfilesexist") Then
                        eiskipfilelistpagex = "0"
                        eibodyframediv1.Visible = True
                        eibodyframediv1.Disabled = False
                    Else
                        eibodyframediv1.Visible = False
                        eibodyframediv1.Disabled = True
                    End If
                End If


            End If
            Dim eidiritemx As String()
            eidiritemx = eivirtpathtoselecteditem.Split("/")
            Dim eidiritemcount As Integer = eidiritemx.Length
            ' A folder whose last segment is "UPLOAD" (any case) always shows the upload panel,
            ' whatever its layout file says.
            If (UCase(eidiritemx(eidiritemcount - 1))) = UCase("UPLOAD") Then
                CheckBox4.Checked = "True"
            End If


            If CheckBox4.Checked = True Then
                eibodypanel1.Visible = True
                eibodypanel1.Enabled = True
                eibodyframediv1.Visible = True
                eibodyframediv1.Disabled = False
                eiskipfilelistpagex = "0"

            End If

            ' Nothing to show: ordering prefixes are stripped from eiptsi, the label is turned
            ' into breadcrumbs, and the configured pre and post text is wrapped around it. The
            ' role is then switched to the error page and checkthispagename is re-entered, which
            ' hides every panel and shows the help area.
            If eiskipfilelistpagex = "1" Then

                If eiptsi.Contains(eiorderingchar) Then
                    Dim eiptsitemp As String = ""
                    For Each eiitem1 In eiptsi.Split("/")
                        If eiitem1.Contains(eiorderingchar) Then
                            eiptsitemp += eiitem1.Split(eiorderingchar)(1) & "/"
                        Else
                            eiptsitemp += eiitem1 & "/"

                        End If
                    Next
                    eiptsi = eiptsitemp.TrimEnd("/")
                End If
                ' A single space keeps the message from showing nothing between the pre and post
                ' text.
                If eilabel1.Length = 0 Then
                    eilabel1 = " "

                End If

                Dim eierrstring As String = eilabel1.TrimEnd(Chr(92)).Replace("/", " > ")
                eihelptextsite1.Text = einocontentpagepretext & eierrstring & einocontentpageposttext

                eihelptext1.Enabled = False
                eihelptext1.Visible = False
                eihelpdiv1.Disabled = False
                eihelpdiv1.Visible = True
                eihelpdiv1.DataBind()
                eithispage = "EIERROR.ASPX"
                checkthispagename()

            End If

        End If


    End Sub
    Protected Sub eibodysubmit1_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles eibodysubmit1.ServerClick
        ' Rebuilding the page first runs readsettingsfiles and the layout read, which set the SMTP
        ' settings, the target folder and the mail recipients that this handler relies on.
        checkthispagename()

        If Not eismtpservernameoripaddress = "" Then
            smtpsvr.Host = eismtpservernameoripaddress
        End If
        If Not eismtpserverport = "" Then
            ' The port string is converted to an Integer by assignment. Credentials are set only
            ' when both a user name and a password are configured; otherwise the client keeps its
            ' defaults.
            smtpsvr.Port = eismtpserverport
        End If

        If Not eismtpserverpassword = "" Then
            If Not eismtpserverusername = "" Then
                smtpsvr.UseDefaultCredentials = False
                smtpsvr.Credentials = New System.Net.NetworkCredential(eismtpserverusername, eismtpserverpassword)
            End If
        End If


        Dim targetdirx As String = MapPath(eivirtpathtoselecteditem) & "\"
        Dim uploadedfile As HttpPostedFile
        Dim targetfilex As String
        Dim eiresulttext As String = ""

        ' Uploads require the user's identity to have write rights on the selected folder.
        ' Otherwise only a denial message is shown.
        If Not caniaccessdir(MapPath(eivirtpathtoselecteditem), 1) Then
            eiresulttext = "<a style='color:#A31515'> Accedd Denied for user: " & eimyname & " </a>" & eibodycheckbox1.Value
        Else

            Try

                For i As Integer = 0 To Request.Files.Count - 1 Step 1

                    uploadedfile = Request.Files(i)

                    ' The extension is the text after the last dot, compared case-insensitively
                    ' with the uploadablefiles list. For example, "report.final.PDF" gives "PDF",
                    ' which matches "pdf". A name without a dot is compared as a whole.
                    Dim eiuploadedfilesplit As String() = uploadedfile.FileName.Split(".")
                    Dim eiuploadedfilesplitcount As Integer = eiuploadedfilesplit.Length


                    If uploadedfile Is Nothing Or uploadedfile.FileName = "" Or uploadedfile.ContentLength < 1 Then
                        eiresulttext = "Select a file to upload."

                    Else
                        targetfilex = uploadedfile.FileName
                        ' Only the file name part is kept, so a client-supplied path is not used
                        ' when saving.
                        targetfilex = System.IO.Path.GetFileName(targetfilex)

                        Dim checkfiletypeint As Integer = 0

                        For Each eiuploadablefile As String In eiuploadablefiles

                            If UCase(eiuploadedfilesplit(eiuploadedfilesplitcount - 1)) = UCase(eiuploadablefile) Then

                                checkfiletypeint = 1
                            End If
                        Next

                        If checkfiletypeint = 1 Then
                            ' An existing file is overwritten only when the overwrite checkbox is
                            ' ticked. Each saved file sends one notification per recipient,
                            ' provided recipients, a sender and an SMTP server are all set.
                            If My.Computer.FileSystem.FileExists(targetdirx & targetfilex) Then
                                If eibodycheckbox1.Checked = True Then
                                    uploadedfile.SaveAs(targetdirx & targetfilex)
                                    eiresulttext += "Uploaded File: " & uploadedfile.FileName


                                    If Not eimailto(0) = "" Then

                                        If Not eimailfrom = "" Then

                                            If Not eismtpservernameoripaddress = "" Then

                                                For Each eimailtoitem As String In eimailto
                                                    Dim eemailx As New System.Net.Mail.MailMessage(eimailfrom, eimailtoitem)

                                                    eemailx.Subject = "User: " & eimyname & ", uploaded file: '" & uploadedfile.FileName & "'"
                                                    eemailx.Body = "User: " & eimyname & ", uploaded file: '" & uploadedfile.FileName & "', on: " & DateTime.Now.ToLongDateString & " " & DateTime.Now.ToShortTimeString
                                                    eemailx.IsBodyHtml = True

                                                    smtpsvr.Send(eemailx)
                                                Next
                                            End If

                                        End If

                                    End If


                                Else
                                    ' Error messages assign with "=" while successes append with
                                    ' "+=", so a later error replaces earlier success text for the
                                    ' same request.
                                    eiresulttext = "<a style='color:#A31515'> The file exists, as a precaution you must first select the checkbox above and retry the upload.</a>" & eibodycheckbox1.Value
                                End If
                            Else
                                uploadedfile.SaveAs(targetdirx & targetfilex)
                                eiresulttext += "Uploaded File: " & uploadedfile.FileName

                                If Not eimailto(0) = "" Then


                                    If Not eimailfrom = "" Then

                                        If Not eismtpservernameoripaddress = "" Then

                                            For Each eimailtoitem As String In eimailto
                                                Dim eemailx As New System.Net.Mail.MailMessage(eimailfrom, eimailtoitem)

                                                eemailx.Subject = "User: " & eimyname & ", uploaded file: '" & uploadedfile.FileName & "'"
                                                eemailx.Body = "User: " & eimyname & ", uploaded file: '" & uploadedfile.FileName & "', on: " & DateTime.Now.ToLongDateString & " " & DateTime.Now.ToShortTimeString


                                                eemailx.IsBodyHtml = True

                                                smtpsvr.Send(eemailx)
                                            Next
                                        End If

                                    End If

                                End If
                            End If
                        Else
                            eiresulttext = "This file type is not allowed!"

                        End If

                    End If
                Next
            Catch ex As Exception
                eiresulttext += "<BR /><BR /><BR />" & HttpUtility.HtmlEncode(ex.Message)
            End Try
        End If

        eibodysubmitresult1.Visible = True
        eibodysubmitresult1.Text = eiresulttext

    End Sub

    ''' <summary>
    ''' Builds a 160px thumbnail grid. Each image is wrapped in a div and table cell sized 180 by
    ''' 190 px (size + 20, size + 30), with a link and caption that point at eithumbs.aspx.
    ''' eithumbschk records that at least one thumbnail was made.
    ''' </summary>
    Private Sub thumbs()

        Dim eithumbsize As Integer = 160

        Dim eistaticdivx As New System.Web.UI.HtmlControls.HtmlGenericControl("div")
        eistaticdivx.Attributes.Item("Class") = "eithumbsdivx"

        eibodyframethumbsdiv1.Controls.Add(eistaticdivx)


        Dim eidinfo1 As New System.IO.DirectoryInfo(MapPath(eivirtpathtoselecteditem))

        For Each eithumbfile As System.IO.FileInfo In eidinfo1.GetFiles


            ' Thumbnails are produced only when the filestoignore setting has a non-empty first
            ' entry and an image-type list is set. Files named in the ignore list are skipped.
            If Not eifilestoignore(0) = "" Then
                eiadditemok = 1
                For Each eifilestoignoreitem1 As String In eifilestoignore
                    If UCase(eithumbfile.Name) = UCase(eifilestoignoreitem1) Then
                        eiadditemok = 0
                    End If
                Next

                If eiadditemok = 1 Then
                    If Not eiimagetypesforthumbs(0) = "" Then

                        For Each eithumbfiletypeitem As String In eiimagetypesforthumbs

                            If UCase(eithumbfile.Extension) = UCase("." & eithumbfiletypeitem) Then

                                Dim eithumbsimglink As New WebControls.ImageButton
                                eithumbsimglink.AlternateText = eithumbfile.Name
                                eithumbsimglink.PostBackUrl = "eithumbs.aspx?eiimg=" & eivirtpathtoselecteditem & "/" & eithumbfile.Name
                                eithumbsimglink.ImageUrl = "eithumbs.aspx?eiimg=" & eivirtpathtoselecteditem & "/" & eithumbfile.Name & "&eiimgtmbheight=" & eithumbsize


                                eithumbsimglink.Attributes.Item("Class") = "eithumbsimg"
                                Dim eithumbsimgdesclink As New WebControls.HyperLink
                                eithumbsimgdesclink.Attributes.Item("Class") = "eithumbsimgdesc"
                                eithumbsimgdesclink.NavigateUrl = "eithumbs.aspx?eiimg=" & eivirtpathtoselecteditem & "/" & eithumbfile.Name
                                eithumbsimgdesclink.Text = eithumbfile.Name.ToLower
                                Dim eitext1count As Int16
                                ' Captions longer than 20 characters are cut to 20 and given
                                ' "...". For example, "a_very_long_image_file_name.jpg" (31
                                ' characters) becomes "a_very_long_image_fi...".
                                If eithumbsimgdesclink.Text.Length > 20 Then
                                    eitext1count = eithumbsimgdesclink.Text.Length - 20
                                    eithumbsimgdesclink.Text = eithumbsimgdesclink.Text.Remove(20, eitext1count)
                                    eithumbsimgdesclink.Text += "..."
                                End If

                                Dim eibreak As New System.Web.UI.HtmlControls.HtmlGenericControl("br")

                                Dim eidivx As New System.Web.UI.HtmlControls.HtmlGenericControl("div")


                                Dim eitablex As New System.Web.UI.HtmlControls.HtmlGenericControl("table")
                                Dim eitrx As New System.Web.UI.HtmlControls.HtmlGenericControl("tr")

                                Dim eitdx As New System.Web.UI.HtmlControls.HtmlGenericControl("td")

                                eidivx.Attributes.Item("Class") = "eithumbsdiv"
                                eitablex.Attributes.Item("Class") = "eithumbstable"
                                eitrx.Attributes.Item("Class") = "eithumbstr"
                                eitdx.Attributes.Item("Class") = "eithumbstd"


                                eitdx.Attributes.Item("width") = eithumbsize + 20 & "px"
                                eitdx.Attributes.Item("height") = eithumbsize + 30 & "px"

                                eidivx.Attributes.Item("width") = eithumbsize + 20 & "px"
                                eidivx.Attributes.Item("height") = eithumbsize + 30 & "px"

                                eitdx.Style("width") = eithumbsize + 20 & "px"
                                eitdx.Style("height") = eithumbsize + 30 & "px"

                                eidivx.Style("width") = eithumbsize + 20 & "px"
                                eidivx.Style("height") = eithumbsize + 30 & "px"

                                eitdx.Controls.Add(eithumbsimglink)
                                eitdx.Controls.Add(eibreak)
                                eitdx.Controls.Add(eithumbsimgdesclink)
                                eitrx.Controls.Add(eitdx)

                                eitablex.Controls.Add(eitrx)

                                eidivx.Controls.Add(eitablex)



                                eistaticdivx.Controls.Add(eidivx)

                                eithumbschk = True

                            End If

                        Next

                    End If
                End If
            End If


        Next


    End Sub

    ''' <summary>
    ''' Fills the file grid for the selected folder. If thumbnails are switched on and at least one
    ''' was produced, the grid is skipped entirely. The grid gets the skin colours from
    ''' readsettingsfiles and four columns: name link, size, type and last write time. Binding
    ''' happens when the page data-binds after dispatch.
    ''' </summary>
    Private Sub filelist()


        EIBODYFILELISTASPX()


        If CheckBox3.Checked = True Then
            thumbs()


            If eithumbschk = True Then
                Exit Sub
            End If

        End If

        eibodyfilelist1.GridLines = GridLines.Both


        eibodyfilelist1.Font.Bold = "false"
        eibodyfilelist1.HeaderStyle.CssClass = "eibodyfilelist1header"

        eibodyfilelist1.HeaderStyle.BorderColor = (System.Drawing.ColorTranslator.FromHtml("gray"))

        eibodyfilelist1.HeaderStyle.ForeColor = (System.Drawing.ColorTranslator.FromHtml(eifilelistheadercolour))


        eibodyfilelist1.ItemStyle.BackColor = (System.Drawing.ColorTranslator.FromHtml(eifilelistbackcolour1))
        eibodyfilelist1.AlternatingItemStyle.BackColor = (System.Drawing.ColorTranslator.FromHtml(eifilelistbackcolour2))
        eibodyfilelist1.SelectedItemStyle.BackColor = (System.Drawing.ColorTranslator.FromHtml(eifilelistbackcolour2))

        eibodyfilelist1.EditItemStyle.BackColor = (System.Drawing.ColorTranslator.FromHtml("#7C6F57"))
        eibodyfilelist1.FooterStyle.CssClass = "eibodyfilelist1footer"

        eibodyfilelist1.AutoGenerateColumns = False

        Dim eihyperlink1 As New WebControls.HyperLinkColumn
        eihyperlink1.ItemStyle.HorizontalAlign = HorizontalAlign.Left
        Dim eiboundfilesizecolumn1 As New WebControls.BoundColumn
        Dim eiboundfiletypecolumn As New WebControls.BoundColumn
        Dim eiboundLastAccessTimecolumn As New WebControls.BoundColumn
        Dim eiboundlastwritetimecolumn As New WebControls.BoundColumn
        Dim eiboundcreatetimecolumn As New WebControls.BoundColumn

        Dim eihyperlink2 As New WebControls.HyperLinkColumn

        eihyperlink1.DataTextField = "Name"
        eihyperlink1.SortExpression = "Name"
        eihyperlink1.HeaderText = "Name"
        eihyperlink1.Target = ("_blank")


        ' Name links are relative to the folder's virtual path. For example,
        ' "/intranet/content/News/a.pdf".
        eihyperlink1.DataNavigateUrlFormatString = eivirtpathtoselecteditem & "/" & "{0}"
        eihyperlink1.DataNavigateUrlField = "Name"


        eiboundfilesizecolumn1.DataField = "Length"
        eiboundfilesizecolumn1.SortExpression = "Length"
        eiboundfilesizecolumn1.HeaderText = "File Size(Bytes)"

        eiboundfiletypecolumn.DataField = "Extension"
        eiboundfiletypecolumn.SortExpression = "Extension"
        eiboundfiletypecolumn.HeaderText = "File Type"

        eiboundLastAccessTimecolumn.DataField = "LastAccessTime"
        eiboundLastAccessTimecolumn.SortExpression = "LastAccessTime"
        eiboundLastAccessTimecolumn.HeaderText = "Last Accessed"

        eiboundlastwritetimecolumn.DataField = "LastWriteTime"
        eiboundlastwritetimecolumn.SortExpression = "LastWriteTime"
        eiboundlastwritetimecolumn.HeaderText = "Date Uploaded"

        eibodyfilelist1.Columns.Add(eihyperlink1)
        eibodyfilelist1.Columns.Add(eiboundfilesizecolumn1)
        eibodyfilelist1.Columns.Add(eiboundfiletypecolumn)
        eibodyfilelist1.Columns.Add(eiboundlastwritetimecolumn)

        ' The Edit column needs all of these: write rights on the folder, a client inside a
        ' configured range (or "all"), a user who is not anonymous, and a configured share. An
        ' empty range setting means no Edit column.
        Dim eiseditemoverride As String = "1"

        If Not caniaccessdir(MapPath(eivirtpathtoselecteditem), 1) Then
            eiseditemoverride = "0"
        Else

            If Not eiiprangesallowedtoseeeditcolumn(0) = "" Then

                If UCase(eiiprangesallowedtoseeeditcolumn(0)) = UCase("all") Then
                    eiseditemoverride = "1"
                Else
                    For Each eiserveriprange1 As String In eiiprangesallowedtoseeeditcolumn

                        Dim eiserveriprange As String() = eiserveriprange1.Split(".")
                        Dim eiuseriprange As String() = Request.UserHostAddress.Split(".")

                        Dim eiipcounterx1 As Integer
                        For eiipcounterx1 = 0 To UBound(eiserveriprange)

                            If eiserveriprange(eiipcounterx1) = eiuseriprange(eiipcounterx1) Then
                                eiseditemoverride = "1"
                                If eiipcounterx1 = UBound(eiserveriprange) Then
                                    GoTo eieditipcheckdone
                                End If
                            Else
                                eiseditemoverride = "0"
                                Exit For
                            End If
                        Next


                    Next
                End If
            Else
                eiseditemoverride = "0"

            End If
eieditipcheckdone:
            If eimyname = "Annonymous" Then
                eiseditemoverride = "0"
            End If

            If Not eiuncshare = "0" Then
                If eiseditemoverride = "1" Then
                    If Request.Browser.Browser.ToString.StartsWith("IE") Then
                        eihyperlink2.HeaderText = "Edit"

                    Else

                        eihyperlink2.HeaderText = "Edit - (see Firefox notes)"
                    End If

                    eihyperlink2.DataNavigateUrlField = "Name"
                    eihyperlink2.ItemStyle.HorizontalAlign = HorizontalAlign.Left


                    ' Edit links open the file over the UNC share, with the item path converted to
                    ' backslashes and {0} filled with the file name.
                    eihyperlink2.DataNavigateUrlFormatString = "file:///" & eiuncrootpath & eiptsi.Replace("/", "\") & "\{0}"
                    eihyperlink2.Text = "Edit"
                    eihyperlink2.Target = ("_blank")
                    eibodyfilelist1.Columns.Add(eihyperlink2)

                End If
            End If

        End If
        Dim eidinfo1 As New System.IO.DirectoryInfo(MapPath(eivirtpathtoselecteditem))

        Dim eiallfiles As System.IO.FileInfo()
        eiallfiles = eidinfo1.GetFiles

        Dim eilistedfiles As System.IO.FileInfo()
        eilistedfiles = Nothing

        ' Files are copied into eilistedfiles one at a time, growing the array by one element each
        ' time. If every file is ignored, the array stays Nothing.
        If Not eifilestoignore(0) = "" Then
            Dim eilistedfilecount As Integer = 0
            For eifileindex = 0 To UBound(eiallfiles)
                eiadditemok = 1
                For Each eifilestoignoreitem1 As String In eifilestoignore

                    If UCase(eiallfiles(eifileindex).Name) = UCase(eifilestoignoreitem1) Then
                        eiadditemok = 0
                    End If

                Next

                If eiadditemok = 1 Then
                    ReDim Preserve eilistedfiles(eilistedfilecount)
                    eilistedfiles(eilistedfilecount) = eiallfiles(eifileindex)
                    eilistedfilecount += 1
                End If

            Next
        Else
            eilistedfiles = eiallfiles
        End If
        Dim eilabel1x As String = ""
        For Each eiitem1 In eiptsi.Split("/")
            If eiitem1.Contains(eiorderingchar) Then
                eilabel1x += eiitem1.Split(eiorderingchar)(1) & "/"
            Else
                eilabel1x += eiitem1 & "/"

            End If
        Next

        ' A Nothing list is reported to checkcontent through remitemok, which then keeps the list
        ' panel hidden.
        If eilistedfiles Is Nothing Then

            remitemok = "onlyignoredfilesexist"

        Else
            eibodyfilelist1.DataSource = eilistedfiles

            If UBound(eiallfiles) = -1 Then
                eibodyframediv1.Visible = False

            End If


        End If

    End Sub


    ''' <summary>
    ''' Reports whether the identity has read or write rights on a directory, judged from its ACL
    ''' rules, including inherited ones. A rule applies when it names the process's Windows identity
    ''' or a role held by the thread principal. The rule must contain every bit of the requested
    ''' right. Any matching deny gives False, at least one matching allow is needed, and a missing
    ''' path gives False.
    ''' </summary>
    Function caniaccessdir(ByVal Path As String, ByVal write As Boolean) As Boolean


        If My.Computer.FileSystem.DirectoryExists(Path) = False Then
            Return (False)
        End If

        Dim DI As System.IO.DirectoryInfo = FileIO.FileSystem.GetDirectoryInfo(Path)
        Dim theUserIdentity As WindowsIdentity = WindowsIdentity.GetCurrent()
        Dim thisPrincipal As WindowsPrincipal = Thread.CurrentPrincipal

        Dim authRules As System.Security.AccessControl.AuthorizationRuleCollection = _
        DI.GetAccessControl.GetAccessRules(True, True, _
        GetType(System.Security.Principal.SecurityIdentifier))

        Dim hasDenyRule As Boolean = False
        Dim hasAllowRule As Boolean = False

        For i As Integer = 0 To authRules.Count - 1

            Dim currentRule As FileSystemAccessRule = CType(authRules(i), FileSystemAccessRule)


            If theUserIdentity.User.Equals(currentRule.IdentityReference) _
            Or thisPrincipal.IsInRole(CType(currentRule.IdentityReference, System.Security.Principal.SecurityIdentifier)) Then

                If currentRule.AccessControlType.Equals(AccessControlType.Deny) Then

                    ' Checking the Access-denied condition.
                    If write Then
                        If (currentRule.FileSystemRights And FileSystemRights.Write) _
                           = FileSystemRights.Write Then
                            hasDenyRule = True
                        End If
                    Else
                        If (currentRule.FileSystemRights And FileSystemRights.Read) _
                            = FileSystemRights.Read Then
                            hasDenyRule = True
                        End If
                    End If

                ElseIf currentRule.AccessControlType.Equals(AccessControlType.Allow) Then
                    ' Checking the Access-allowed condition.
                    If write Then
                        If (currentRule.FileSystemRights And FileSystemRights.Write) _
                           = FileSystemRights.Write Then
                            hasAllowRule = True
                        End If
                    Else

                        If (currentRule.FileSystemRights And FileSystemRights.Read) _
                           = FileSystemRights.Read Then
                            hasAllowRule = True
                        End If
                    End If


                End If

            End If

        Next

        If Not hasDenyRule And hasAllowRule Then
            Return (True)
        Else
            Return (False)
        End If

    End Function

    ''' <summary>
    ''' Same rule evaluation as caniaccessdir, applied to a single file's ACL. A missing file gives
    ''' False.
    ''' </summary>
    Function caniaccessfile(ByVal Path As String, ByVal write As Boolean) As Boolean

        If Not My.Computer.FileSystem.FileExists(Path) Then
            Return (False)
        End If

        Dim targetfile As System.IO.FileInfo = FileIO.FileSystem.GetFileInfo(Path)
        Dim theUserIdentity As WindowsIdentity = WindowsIdentity.GetCurrent()
        Dim thisPrincipal As WindowsPrincipal = Thread.CurrentPrincipal

        Dim authRules As System.Security.AccessControl.AuthorizationRuleCollection = _
        targetfile.GetAccessControl.GetAccessRules(True, True, _
        GetType(System.Security.Principal.SecurityIdentifier))

        Dim hasDenyRule As Boolean = False
        Dim hasAllowRule As Boolean = False

        For i As Integer = 0 To authRules.Count - 1

            Dim currentRule As FileSystemAccessRule = CType(authRules(i), FileSystemAccessRule)


            If theUserIdentity.User.Equals(currentRule.IdentityReference) _
            Or thisPrincipal.IsInRole(CType(currentRule.IdentityReference, System.Security.Principal.SecurityIdentifier)) Then

                If currentRule.AccessControlType.Equals(AccessControlType.Deny) Then

                    ' Checking the Access-denied condition.
                    If write Then
                        If (currentRule.FileSystemRights And FileSystemRights.Write) _
                           = FileSystemRights.Write Then
                            hasDenyRule = True
                        End If
                    Else
                        If (currentRule.FileSystemRights And FileSystemRights.Read) _
                            = FileSystemRights.Read Then
                            hasDenyRule = True
                        End If
                    End If

                ElseIf currentRule.AccessControlType.Equals(AccessControlType.Allow) Then
                    ' Checking the Access-allowed condition.
                    If write Then
                        If (currentRule.FileSystemRights And FileSystemRights.Write) _
                           = FileSystemRights.Write Then
                            hasAllowRule = True
                        End If
                    Else

                        If (currentRule.FileSystemRights And FileSystemRights.Read) _
                           = FileSystemRights.Read Then
                            hasAllowRule = True
                        End If
                    End If


                End If

            End If

        Next

        If Not hasDenyRule And hasAllowRule Then
            Return (True)
        Else
            Return (False)
        End If

    End Function

    ''' <summary>
    ''' Loads eiskin.ini and eisettings.ini into parallel, sorted key and value arrays, fills the
    ''' configuration fields, and derives the selected folder from eiptsi. A missing eisettings.ini
    ''' redirects to eibuild.aspx. A missing required key redirects to the full build page. Unsafe
    ''' or unknown paths and other users' secure folders redirect to the error page.
    ''' </summary>
    Private Sub readsettingsfiles()
        If My.Computer.FileSystem.FileExists(Server.MapPath("eiskin.ini")) = False Then
            ' A missing skin file is created with two placeholder lines, so the parsing below
            ' always has something to read.
            IO.File.WriteAllText(Server.MapPath("eiskin.ini"), "1and1=2" & vbCrLf & "2and2=4")
        End If

        If My.Computer.FileSystem.FileExists(MapPath(".") & "\eiskin.ini") Then

            eisettings = IO.File.ReadAllLines(MapPath(".") & "\eiskin.ini")
            Array.Sort(eisettings)

            If Not UBound(eisettings) = -1 Then
                ReDim eisettingvar(UBound(eisettings))
                ReDim eisettingval(UBound(eisettings))

                For i As Integer = LBound(eisettings) To UBound(eisettings)
                    Dim eisettings1() As String = eisettings(i).Split("=")

                    ' Lines without "=" are skipped, leaving Nothing in both arrays at that index.
                    If eisettings(i).Contains("=") = True Then
                        eisettingvar(i) = eisettings1(0)
                        eisettingval(i) = eisettings1(1)

                        For eisettings11 = LBound(eisettings1) + 2 To UBound(eisettings1)
                            'uses incase has more than 1 = after it
                            eisettingval(i) += "=" & eisettings1(eisettings11)
                        Next


                    End If
                Next
            End If
        End If


        ' Skin colours are optional. A missing key makes the lookup fail, Resume Next skips it,
        ' and the field keeps its "" default.
        On Error Resume Next
        eiframetransparency = eisettingval(Array.BinarySearch(eisettingvar, "frametransparency"))
        eifilelistbackcolour1 = eisettingval(Array.BinarySearch(eisettingvar, "filelistbackcolour1"))
        eifilelistbackcolour2 = eisettingval(Array.BinarySearch(eisettingvar, "filelistbackcolour2"))
        eifilelistheadercolour = eisettingval(Array.BinarySearch(eisettingvar, "filelistheadercolour"))
        On Error GoTo 0

        If My.Computer.FileSystem.FileExists(MapPath(".") & "\eisettings.ini") Then
            eisettings = IO.File.ReadAllLines(MapPath(".") & "\eisettings.ini")
            Array.Sort(eisettings)
            ReDim eisettingvar(UBound(eisettings))
            ReDim eisettingval(UBound(eisettings))
            On Error Resume Next ' for now as low chance of error
            For eisettingsi = LBound(eisettings) To UBound(eisettings)

                Dim eisettings1() As String = eisettings(eisettingsi).Split("=")
                eisettingvar(eisettingsi) = eisettings1(0)
                eisettingval(eisettingsi) = eisettings1(1)

                For eisettings11 = LBound(eisettings1) + 2 To UBound(eisettings1)
                    'uses incase has more than 1 = after it
                    eisettingval(eisettingsi) += "=" & eisettings1(eisettings11)
                Next

            Next

            On Error GoTo 0

        Else
            Response.Redirect("eibuild.aspx?1154")
        End If
        ' The jump skips the redirect under label 10, which is reached only through On Error GoTo
        ' 10 when a required lookup below fails.
        GoTo 20
10:
        Response.Redirect("xeibuild.aspx?eifullbuild=TRUE")

20:
        ' Every key read from here onward is required. For example, without "homemenuitem" the
        ' negative BinarySearch index raises an error and the request is sent to the full build
        ' page.
        On Error GoTo 10

        eiresultsperpage = eisettingval(Array.BinarySearch(eisettingvar, "resultsperpage")).Split(",")
        eiuncshare = eisettingval(Array.BinarySearch(eisettingvar, "uncshare"))
        eifilestoincludeinsearchoptions = eisettingval(Array.BinarySearch(eisettingvar, "filestoincludeinsearchoptions")).Split(",")

        eidefaultrootpath = eisettingval(Array.BinarySearch(eisettingvar, "defaultrootpath"))

        eiuncshare = eisettingval(Array.BinarySearch(eisettingvar, "uncshare"))

        eismtpservernameoripaddress = eisettingval(Array.BinarySearch(eisettingvar, "smtpservernameoripaddress"))
        eismtpserverport = eisettingval(Array.BinarySearch(eisettingvar, "smtpserverport"))
        eismtpserverusername = eisettingval(Array.BinarySearch(eisettingvar, "smtpserverusername"))
        eismtpserverpassword = eisettingval(Array.BinarySearch(eisettingvar, "smtpserverpassword"))

        einocontentpagepretext = eisettingval(Array.BinarySearch(eisettingvar, "nocontentpagepretext"))
        einocontentpageposttext = eisettingval(Array.BinarySearch(eisettingvar, "nocontentpageposttext"))

        eiiprangesallowedtoseeeditcolumn = eisettingval(Array.BinarySearch(eisettingvar, "iprangesallowedtoseeeditcolumn")).Split(",")
        eiiprangesallowedtoseebackendfoldersicon = eisettingval(Array.BinarySearch(eisettingvar, "iprangesallowedtoseebackendfoldersicon")).Split(",")
        eihomemenuitem = eisettingval(Array.BinarySearch(eisettingvar, "homemenuitem"))

        eiorderingchar = eisettingval(Array.BinarySearch(eisettingvar, "orderingchar"))


        eifilestoignore = eisettingval(Array.BinarySearch(eisettingvar, "filestoignore")).Split(",")
        eidirectoriestoignore = eisettingval(Array.BinarySearch(eisettingvar, "directoriestoignore")).Split(",")
        eiuploadablefiles = eisettingval(Array.BinarySearch(eisettingvar, "uploadablefiles")).Split(",")

        eiimagetypesforthumbs = eisettingval(Array.BinarySearch(eisettingvar, "imagetypesforthumbs")).Split(",")

        ' Secure areas are read only when Session("eiportal") is true. Otherwise the "placeholder"
        ' entry switches the secure-area check off.
        If Session("eiportal") = True Then
            eisecureareasbyloginname = eisettingval(Array.BinarySearch(eisettingvar, "secureareasbyloginname")).Split(",")

        Else
            eisecureareasbyloginname = "placeholder".Split(",")
        End If
        On Error GoTo 0
        ' The page folder is the execution path minus its last segment. For example,
        ' "/intranet/eibody.aspx" gives "/intranet/", and with defaultrootpath "content/" the root
        ' item path is "/intranet/content/".
        eivirtpath = Request.CurrentExecutionFilePath.Remove(Request.CurrentExecutionFilePath.Length - Request.Url.Segments(Request.Url.Segments.Length - 1).Length)
        eirealpath = MapPath(eivirtpath)
        eivirtpathtorootitem = eivirtpath & eidefaultrootpath


        Dim eilabel1x As String = "temp"
        Dim eioriptsi As String = LCase(eiptsi)

        Dim eimyname1 As String = eimyname.Replace("\", "/")


        If eiptsi = "" Then
            eiptsi = eihomemenuitem
        Else
            ' Any item path containing "/.", ".." or "./" is sent to the access-denied page before
            ' it is mapped to disk.
            If eiptsi.Contains("/.") Then

                Response.Redirect("eierror.aspx?error=accessdenied&eitp=" & Request.QueryString("eitp") & "&eiptsi=" & Request.QueryString("eiptsi"))

            End If

            If eiptsi.Contains("..") Then

                Response.Redirect("eierror.aspx?error=accessdenied&eitp=" & Request.QueryString("eitp") & "&eiptsi=" & Request.QueryString("eiptsi"))

            End If

            If eiptsi.Contains("./") Then

                Response.Redirect("eierror.aspx?error=accessdenied&eitp=" & Request.QueryString("eitp") & "&eiptsi=" & Request.QueryString("eiptsi"))

            End If

            ' The share root uses the first label of the server's DNS name. For example, host
            ' "srv01.example.local" and share "docs" give "\\srv01\docs\".
            Dim eihost As System.Net.IPHostEntry = Dns.GetHostEntry(Context.Request.ServerVariables("local_addr"))

            Dim eiserverlongname As String = eihost.HostName
            Dim eiserverx As String = eiserverlongname.Split(".")(0)
            If Not eiuncshare = "0" Then
                eiuncrootpath = "\\" & eiserverx & "\" & eiuncshare & "\"
            Else
                eiuncrootpath = "NO_SHARE_EXISTS"

            End If


            ' The requested folder must exist under the content root; otherwise the request goes
            ' to the access-denied page.
            If Not My.Computer.FileSystem.DirectoryExists(MapPath(eivirtpath & eidefaultrootpath & eiptsi)) Then

                Response.Redirect("eierror.aspx?error=accessdenied&eitp=" & Request.QueryString("eitp") & "&eiptsi=" & Request.QueryString("eiptsi"))

            Else
                On Error Resume Next

                If Not eisecureareasbyloginname(0) = "placeholder" Then
                    Dim eisecureareasbyloginnamecount As Integer = 0

                    For Each eisecureareasbyloginitem As String In eisecureareasbyloginname

                        If eioriptsi.Contains(LCase(eisecureareasbyloginitem)) Then

                            If eimyname1.Length <= 3 Then

                                Response.Redirect("eierror.aspx?error=accessdenied&eitp=" & Request.QueryString("eitp") & "&eiptsi=" & Request.QueryString("eiptsi"))

                            End If

                            If (eioriptsi & "/").StartsWith(LCase(eisecureareasbyloginitem & "/" & eimyname1 & "/")) Then

                                If My.Computer.FileSystem.DirectoryExists(MapPath(eivirtpath & eidefaultrootpath & "/" & eisecureareasbyloginitem & "/" & eimyname1)) Then
                                    Dim eisecureareaprefixlength As Integer = (eisecureareasbyloginitem & "/" & eimyname1).Length
                                    eilabel1x = eisecureareasbyloginitem & eiptsi.Remove(0, eisecureareaprefixlength)
                                    Exit For
                                End If
                                Response.Redirect("eierror.aspx?error=accessdenied&eitp=" & Request.QueryString("eitp") & "&eiptsi=" & Request.QueryString("eiptsi"))
                            ElseIf eioriptsi.StartsWith(LCase(eisecureareasbyloginitem) & "/") Then
                                Response.Redirect("eierror.aspx?error=accessdenied&eitp=" & Request.QueryString("eitp") & "&eiptsi=" & Request.QueryString("eiptsi"))
                            End If


                        End If
                        eisecureareasbyloginnamecount += 1
                    Next

                End If

            End If
        End If

        ' Normalises the item path: backslashes become "/", leading slashes are dropped and
        ' doubled slashes are halved in one pass. For example, "/News\\Sports" becomes
        ' "News/Sports".
        eiptsi = eiptsi.Replace("\", "/")

        eiptsi = eiptsi.TrimStart(Chr(47))
        eiptsi = eiptsi.Replace("//", "/")

        eivirtpathtoselecteditem = eivirtpath & eidefaultrootpath & eiptsi

        If eilabel1x <> "temp" Then
            eilabel1 = eilabel1x
        Else
            eilabel1 = eiptsi
        End If

        ' Ordering prefixes are removed from the label only. For example, "01~News/02~Sports" is
        ' displayed as "News/Sports", while eiptsi keeps the prefixes so that the folder path
        ' still resolves.
        If eilabel1.Contains(eiorderingchar) Then
            Dim eielab1tempstr As String = ""
            For Each eiitem1x1 In eilabel1.Split("/")
                If eiitem1x1.Contains(eiorderingchar) Then
                    eielab1tempstr += eiitem1x1.Split(eiorderingchar)(1) & "/"
                Else
                    eielab1tempstr += eiitem1x1 & "/"

                End If
            Next
            eilabel1 = eielab1tempstr.TrimEnd("/")

        End If

    End Sub

    ''' <summary>
    ''' Builds the support text. The edition line depends on the eipro and eiportal session flags. A
    ''' trial session replaces it, and a loopback client replaces it again. User, address, host,
    ''' browser and script details are then appended.
    ''' </summary>
    Private Sub eisupportlabel1build()
        On Error GoTo 0



        If Session("eipro") = True Then
            If Session("eiportal") = True Then
                eisupportlabel1.Text = "<b><br><br>Application Version is: " & eiver & " Pro, Secure Areas/Portal Enabled" & vbCrLf
            Else
                eisupportlabel1.Text = "<b><br><br>Application Version is: " & eiver & " Pro, Secure Areas/Portal Disabled" & vbCrLf

            End If
        Else
            If Session("eiportal") = True Then
                eisupportlabel1.Text = "<b><br><br>Application Version is: " & eiver & " Standard, Secure Areas/Portal Enabled" & vbCrLf
            Else
                eisupportlabel1.Text = "<b><br><br>Application Version is: " & eiver & " Standard, Secure Areas/Portal Disabled" & vbCrLf

            End If

        End If

        If Session("eitrial") = True Then
            eisupportlabel1.Text = "<b><br><br>Application Version is: " & eiver & " Trial Version" & vbCrLf
        End If

        If Request.UserHostAddress = "127.0.0.1" Then
            eisupportlabel1.Text = "<b><br><br>Application Version is: " & eiver & " Loopback Connection" & vbCrLf
        End If

        eisupportlabel1.Text += "<b><br><br>Your Username is: " & eimyname & vbCrLf


        eisupportlabel1.Text += "<br><br>Your IP address is: " & Request.UserHostAddress & vbCrLf
        ' The client's host name comes from a reverse DNS lookup of its address during the
        ' request.
        eisupportlabel1.Text += "<br><br>Your Hostname is: " & System.Net.Dns.GetHostEntry(Context.Request.UserHostAddress).HostName & vbCrLf

        eisupportlabel1.Text += "<br><br>Your Server's ip address is: " & Request.ServerVariables("local_addr").ToString & vbCrLf
        eisupportlabel1.Text += "<br><br>Your Server's hostname is: " & System.Net.Dns.GetHostName() & vbCrLf

        eisupportlabel1.Text += "<br><br>Your Internet Browser is: </b>" & Request.Browser.Browser.ToString() & " " & Request.Browser.Version.ToString & vbCrLf
        eisupportlabel1.Text += "<br><br>Your Platform is: </b>" & Request.Browser.Platform

        If Request.Browser.IsMobileDevice = "1" Then
            eisupportlabel1.Text += "<br><br>This is a Mobile Device"
        End If
        If Request.Browser.EcmaScriptVersion.Major >= "1" Then
            eisupportlabel1.Text += "<br><br>Your Internet Browser supports JavaScript </b>"
        End If
        eisupportlabel1.Text += "<br><br>Your Javascript Version is: " & Request.Browser.JScriptVersion.ToString & "</b>"

        eisupportlabel1.Style("Left") = "50px"

    End Sub

    Protected Sub eibodyrefresh1_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles eibodyrefresh1.ServerClick
        ' Rebuilds the page for the current role, because a postback otherwise only reloads
        ' settings in Page_PreLoad.
        checkthispagename()
    End Sub

End Class
