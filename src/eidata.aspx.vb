Imports System.Data.OleDb
Imports System.IO
Imports System
Imports System.Data
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

Partial Public Class eidata
    Inherits System.Web.UI.Page
    Private eisidetargeturl As String = "eidata.aspx?eitp=eidata"
    Private eidataresultslistbutton1targeturl As String = "eidata.aspx?eitp=eidata"
    Private eicatalog1 As String = "IntranetCat"
    Dim OleDbConnection1 As OleDbConnection
    Private eimyname As String = User.Identity.Name
    Private eirealpath, eisearchvalue1, eisearchcatalog As String
    Private eilabel1 As String = ""
    Private eivirtpathtorootitem, eivirtpathtoselecteditem As String
    Private eiframetransparency As String = ""
    Private eidefaultrootpath, eivirtpath As String
    Private eidirectoriestoignore() As String
    Dim eisettings(), eisettingval(), eisettingvar(), eithumbson, eifilelistoff As String
    Dim smtpsvr As New System.Net.Mail.SmtpClient
    Dim eismtpservernameoripaddress, eismtpserverport, eismtpserverusername, eismtpserverpassword As String
    Dim eimailto() As String, eimailfrom As String, eishowupload As Integer
    Dim remitemok As Object = ""
    Dim einocontentpagepretext, einocontentpageposttext As String
    Dim eiuncrootpath As String
    Dim eiredirecttonewwindow As String = "0"
    Dim eiorderingchar As String = "~"
    Dim eiiprangesallowedtoseeeditcolumn() As String
    Dim eiiprangesallowedtoseebackendfoldersicon() As String
    Dim eiadditemok As Integer = 0
    Dim eihomemenuitem, eibodyfile, eibookmodeon As String
    Dim eisecureareasbyloginname() As String
    Dim eierrdesc As String
    Dim eifilestoignore() As String
    Dim eiuploadablefiles(), eiimagetypesforthumbs() As String
    Dim eilayout(), eilayoutval(), eilayoutvar() As String
    Private eileftframeoff As Integer = 0
    Private eipagetype As Integer
    Private eiptsi As String = ""
    Private eithispage As String
    Private eifilelistbackcolour1 As String = "", eifilelistbackcolour2 As String = ""
    Private eiuncshare As String = ""
    Private exitsub As Integer = 0

    ''' <summary>
    ''' Builds the page key from the eitp query value, uppercased with ".ASPX" added (eitp=eidata
    ''' gives "EIDATA.ASPX"), or else from the last URL segment uppercased. The page is only
    ''' processed when the session marks a standard or trial licence; any other session goes to the
    ''' nolicense error page. Because of On Error Resume Next, a failing statement in this handler
    ''' is skipped rather than stopping it.
    ''' </summary>
    Protected Sub Page_PreLoad(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.PreLoad
 On Error Resume Next
 If Request.QueryString("eitp") <> "" Then
 eithispage = UCase(Request.QueryString("eitp")) & ".ASPX"
 Else
 eithispage = UCase(Request.Url.Segments(Request.Url.Segments.Length - 1))
 End If
 ' eiptsi is the folder path of the selected item, relative to the root folder; it stays empty
 ' when absent, and readsettingsfiles then substitutes the home menu item.
 If Request.QueryString("eiptsi") <> "" Then
 eiptsi = Request.QueryString("eiptsi")
 Else
 End If
 If Session.Item("eistd") = True Then ''' STANDARD
 checkthispagename()
 ElseIf Session.Item("eitrial") = True Then ''' TRIAL
 checkthispagename()
 Else
 Response.Redirect("eierror.aspx?error=nolicense")
 End If
End Sub

''' <summary>
''' Hides the help panel, and for the data page reads settings before rendering, because
''' readsettingsfiles computes eivirtpathtoselecteditem, which EIDATAASPX receives. Page.DataBind
''' runs for every page key, matching or not.
''' </summary>
Private Sub checkthispagename()
 eihelpdiv1.Disabled = True
 eihelpdiv1.Visible = False
 If eithispage = "EIDATA.ASPX" Then
 eipagetype = 6
 readsettingsfiles()
 ' exitsub equal to 1 stops processing, and the flag is reset to 0 first.
 If exitsub <> 1 Then
 Else
 exitsub = 0
 Exit Sub
 End If
 If exitsub <> 1 Then
 EIDATAASPX(eivirtpathtoselecteditem)
 Else
 exitsub = 0
 Exit Sub
 End If
 End If
 Page.DataBind()
End Sub

 ''' <summary>
 ''' Overwrites license.ini in the page's folder with the help box text (False means no append),
 ''' then returns to the referring page's path and query.
 ''' </summary>
 Protected Sub eihelpsubmitbutton1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles eihelpsubmitbutton1.Click
 My.Computer.FileSystem.WriteAllText(Server.MapPath("") & "/license.ini", eihelpbuttoninput1.Text, False)
 Response.Redirect(Request.UrlReferrer.PathAndQuery)
 End Sub


 ''' <summary>
 ''' Loads eisettings.ini as name=value lines and fills the setting fields. If the file is missing,
 ''' it redirects to eibuild.aspx.
 ''' </summary>
 Private Sub readsettingsfiles()
Dim eii As Integer
Dim eijj As Integer
If My.Computer.FileSystem.FileExists(MapPath(".") & "\eisettings.ini") Then
 eisettings = IO.File.ReadAllLines(MapPath(".") & "\eisettings.ini")
 ' The lookups below run Array.BinarySearch over eisettingvar, so the lines are sorted before
 ' being split into names and values.
 Array.Sort(eisettings)
 ReDim eisettingvar(UBound(eisettings, 1))
 ReDim eisettingval(UBound(eisettings, 1))
' A line without "=" fails on eijjj(1); the error is skipped and that value stays Nothing.
On Error Resume Next
For eii = LBound(eisettings, 1) To UBound(eisettings, 1)
Dim eijjj() As String = eisettings(eii).split("=")
eisettingvar(eii) = eijjj(0)
eisettingval(eii) = eijjj(1)
' Parts after the second are joined back with "=", so the line "a=b=c" gives the name "a" and the
' value "b=c".
For eijj = (LBound(eijjj) + 2) To UBound(eijjj)
eisettingval(eii) = eisettingval(eii) & "=" & eijjj(eijj)
Next
Next
On Error GoTo 0
Else
Response.Redirect("eibuild.aspx?119")
End If
' Jumps over label 10, which is only reached through On Error GoTo 10. Any failing lookup below
' then redirects to a full build; for example, a missing name makes BinarySearch return a negative
' index, and indexing eisettingval with it fails.
GoTo 20
10:
Response.Redirect("xeibuild.aspx?eifullbuild=TRUE")
20:

On Error GoTo 10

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

' Per-login secure areas are read only in a portal session. Otherwise the one-element
' "placeholder" array tells the check further down to skip them.
If Session.Item("eiportal") = True Then
 eisecureareasbyloginname = eisettingval(Array.BinarySearch(eisettingvar, "secureareasbyloginname")).Split(",")
Else
 eisecureareasbyloginname = "placeholder".Split(",")
End If

On Error GoTo 0
' Removes the last URL segment from the execution path, so "/site/eidata.aspx" becomes "/site/";
' eirealpath is the disk folder for it.
eivirtpath = Request.CurrentExecutionFilePath.Remove(Request.CurrentExecutionFilePath.Length - Request.Url.Segments((Request.Url.Segments.Length - 1)).Length)
eirealpath = MapPath(eivirtpath)
eivirtpathtorootitem = eivirtpath & eidefaultrootpath
 Dim eisecurearealabel As String = "temp"
 Dim eiptsitmp As String = LCase(eiptsi)
 ' Backslashes in the login name become slashes so it can be matched as path segments, for example
 ' "DOM\ann" becomes "DOM/ann".
 Dim eimyname2 As String = eimyname.Replace("\", "/")
 Dim eisecureareasbyloginitem As String
 ' With no eiptsi, the home menu item is used and none of the checks below run. A path containing
 ' "/.", ".." or "./" is refused, so it cannot climb out of the root.
 If eiptsi = "" Then
 eiptsi = eihomemenuitem
 Else
 If eiptsi.Contains("/.") Then
 Response.Redirect("eierror.aspx?error=accessdenied&eitp=" & Request.QueryString("eitp") & "&eiptsi=" & Request.QueryString("eiptsi"))
 End If
 If eiptsi.Contains("..") Then
 Response.Redirect("eierror.aspx?error=accessdenied&eitp=" & Request.QueryString("eitp") & "&eiptsi=" & Request.QueryString("eiptsi"))
 End If
 If eiptsi.Contains("./") Then
 Response.Redirect("eierror.aspx?error=accessdenied&eitp=" & Request.QueryString("eitp") & "&eiptsi=" & Request.QueryString("eiptsi"))
 End If
 ' A share setting of "0" means no UNC share; otherwise the path is built from the server's local
 ' address and the share name.
 If eiuncshare <> "0" Then
 eiuncrootpath = "\\" & Request.ServerVariables("local_addr") & "\" & eiuncshare & "\"
 Else
 eiuncrootpath = "NO_SHARE_EXISTS"
 End If
 ' The requested folder must exist under the root folder, or access is denied.
 If My.Computer.FileSystem.DirectoryExists(MapPath(eivirtpath & eidefaultrootpath & eiptsi)) = True Then
 If eisecureareasbyloginname(0) <> "placeholder" Then
 eii = 0
 ' For each secure area named anywhere in the lowercased path, the check denies access when the
 ' login name is 3 characters or fewer, including empty. A path under area/login/ is allowed only
 ' if that folder exists, and any other path beginning with area/ is denied.
 For Each eisecureareasbyloginitem In eisecureareasbyloginname
  If eiptsitmp.Contains(LCase(eisecureareasbyloginitem)) Then
    If eimyname2.Length <= 3 Then
  Response.Redirect("eierror.aspx?error=accessdenied&eitp=" & Request.QueryString("eitp") & "&eiptsi=" & Request.QueryString("eiptsi"))
  End If
  If (eiptsitmp & "/").StartsWith(LCase(eisecureareasbyloginitem & "/" & eimyname2 & "/")) Then
  If My.Computer.FileSystem.DirectoryExists(MapPath(eivirtpath & eidefaultrootpath & "/" & eisecureareasbyloginitem & "/" & eimyname2)) = True Then
   ' The label drops the login part. Example: area "staff", login "DOM/ann", eiptsi
   ' "staff/DOM/ann/docs" gives eijj = 13, and the label becomes "staff" plus "/docs", which is
   ' "staff/docs".
   eijj = (eisecureareasbyloginitem & "/" & eimyname2).Length
   eisecurearealabel = eisecureareasbyloginitem & eiptsi.Remove(0, eijj)
   Exit For
  Else
   Response.Redirect("eierror.aspx?error=accessdenied&eitp=" & Request.QueryString("eitp") & "&eiptsi=" & Request.QueryString("eiptsi"))
  End If
  ElseIf eiptsitmp.StartsWith(LCase(eisecureareasbyloginitem) & "/") Then
  Response.Redirect("eierror.aspx?error=accessdenied&eitp=" & Request.QueryString("eitp") & "&eiptsi=" & Request.QueryString("eiptsi"))
  End If
 End If
 Next
 Else
 End If
 Else
  Response.Redirect("eierror.aspx?error=accessdenied&eitp=" & Request.QueryString("eitp") & "&eiptsi=" & Request.QueryString("eiptsi"))
 End If
 End If 'If eiptsi = ""
 ' Normalises the path: slashes become forward, leading slashes are dropped, and one pass of "//"
 ' to "/" runs, so "///" leaves "//".
 eiptsi = eiptsi.Replace("\", "/")
 eiptsi = eiptsi.TrimStart("/")
 eiptsi = eiptsi.Replace("//", "/")
 eivirtpathtoselecteditem = eivirtpath & eidefaultrootpath & eiptsi
 If eisecurearealabel <> "temp" Then
 eilabel1 = eisecurearealabel
 Else
 eilabel1 = eiptsi
 End If
 Dim eilabel1x As String
 Dim eisplitstrarray(), eisplitstrarray2() As String
 Dim eilabel1item As String
 ' In each segment that holds the ordering character, only the text between its first and second
 ' occurrence is kept. Example: "01~News/02~Sport" shows as "News/Sport".
 If eilabel1.Contains(eiorderingchar) Then
 eilabel1x = ""
 eisplitstrarray = eilabel1.Split("/")
 For Each eilabel1item In eisplitstrarray
 If eilabel1item.Contains(eiorderingchar) Then
 eisplitstrarray2 = eilabel1item.Split(eiorderingchar)
 eilabel1x = eilabel1x & eisplitstrarray2(1) & "/"
 Else
 eilabel1x = eilabel1x & eilabel1item & "/"
 End If
 Next
 eilabel1 = eilabel1x.TrimEnd("/")
 End If
 
 End Sub 'private sub readsettingsfiles()
 
 
   ''' <summary>
   ''' Loads data.csv from the selected folder into a DataTable whose columns are named by the first
   ''' line, then shows it either as a list or as a linked grid. Fields are cut at every comma, and
   ''' a line with fewer fields than headers throws when its row is filled.
   ''' </summary>
   Private Sub EIDATAASPX(ByVal eidatavirtpath As String)
 eibody2.ID = "eibody3"
 eidefaulthtml.ID = "eidefaulthtmlx"
Dim eiarr() As String
Dim eiheader As String
Dim eiheaders() As String
 Dim eiddtable As New DataTable
 Dim eiddview As New DataView(eiddtable)
 eiarr = IO.File.ReadAllLines(MapPath(eidatavirtpath) & "\data.csv")
  eiheaders = eiarr(0).Split(",")
 For Each eiheader In eiheaders
 eiddtable.Columns.Add(eiheader)
 Next
 Dim eii3 As Integer = 0
 Dim eiline3 As String
 Dim eiddrow As DataRow
 Dim eij3 As Integer
 ' Every line, including the header line, becomes a row, and the whole line is split again for
 ' each column.
 For Each eiline3 In eiarr
 eiddrow = eiddtable.NewRow
 For eij3 = 0 To eiheaders.Length - 1
 eiddrow(eij3) = eiline3.Split(",")(eij3)
 Next
 eiddtable.Rows.Add(eiddrow)
 eii3 = eii3 + 1
 If eii3 = eiarr.GetLength(0) Then
 Exit For
 End If
 Next
 eiddtable.AcceptChanges()
 
 eidatalistresultslistbutton1.Style("position") = "relative"
 eidatalistresultslistbutton1.Style("left") = "15px"
 ' Without gridview, the list is bound to the whole table, header row included, and the button URL
 ' adds gridview=on. With gridview, the header row is removed, and the button URL leaves gridview
 ' out, so each click switches views.
 If Request.QueryString("gridview") = "" Then
 eidataframediv1.Disabled = False
 eidataframediv1.Visible = True
 eidataframediv2.Disabled = True
 eidataframediv2.Visible = False
 eidatalistresultslist1.DataSource = eiddtable
 eidatalistresultslist1.DataBind()
 eidataresultslistbutton1targeturl = eisidetargeturl & "&gridview=on" & "&eiptsi=" & Request.QueryString("eiptsi")
 Else
 eidataresultslistbutton1targeturl = eisidetargeturl & "&eiptsi=" & Request.QueryString("eiptsi")
 eiddtable.Rows.RemoveAt(0)
 eiddtable.AcceptChanges()

 eidatalistresultslist2.GridLines = Web.UI.WebControls.GridLines.Both
 eidatalistresultslist2.Font.Bold = False
 eidatalistresultslist2.HeaderStyle.CssClass = "eibodyfilelist1header"
 eidatalistresultslist2.HeaderStyle.BorderColor = System.Drawing.ColorTranslator.FromHtml("gray")
 eidatalistresultslist2.ItemStyle.BackColor = System.Drawing.ColorTranslator.FromHtml(eifilelistbackcolour1)
 eidatalistresultslist2.AlternatingItemStyle.BackColor = System.Drawing.ColorTranslator.FromHtml(eifilelistbackcolour2)
 eidatalistresultslist2.SelectedItemStyle.BackColor = System.Drawing.ColorTranslator.FromHtml(eifilelistbackcolour2)
 eidatalistresultslist2.EditItemStyle.BackColor = System.Drawing.ColorTranslator.FromHtml("#7C6F57")
 eidatalistresultslist2.FooterStyle.CssClass = "eibodyfilelist1footer"

    eidataframediv1.Disabled = True
 eidataframediv1.Visible = False
 eidataframediv2.Disabled = False
 eidataframediv2.Visible = True
 ' The grid binds by field name, so data.csv needs headers named id, FName and LName for these
 ' columns.
 Dim eiidcolumn As New Web.UI.WebControls.HyperLinkColumn
  Dim eifnamecolumn As New Web.UI.WebControls.HyperLinkColumn
  Dim eilnamecolumn As New Web.UI.WebControls.HyperLinkColumn
  eiidcolumn.ItemStyle.Width = "200"
  eifnamecolumn.ItemStyle.Width = "510"

                ' Each cell links, in a new window, to eidefault.aspx with the cell value as
                ' eiptsi; the FName and LName links also add dispdir=true.
                eiidcolumn.SortExpression = "id"
				eiidcolumn.HeaderText = "id"
                eiidcolumn.Target = "_blank"
				eiidcolumn.DataTextField = "id"
				eiidcolumn.DataNavigateUrlField = "id"
				eiidcolumn.DataNavigateUrlFormatString = "eidefault.aspx?eiptsi={0}"
				eifnamecolumn.SortExpression = "FName"
				eifnamecolumn.HeaderText = "FName"
                eifnamecolumn.Target = "_blank"
				eifnamecolumn.DataTextField = "FName"
				eifnamecolumn.DataNavigateUrlField = "FName"
				eifnamecolumn.DataNavigateUrlFormatString = "eidefault.aspx?dispdir=true&eiptsi={0}"

				eilnamecolumn.SortExpression = "LName"
				eilnamecolumn.HeaderText = "LName"
                eilnamecolumn.Target = "_blank"
				eilnamecolumn.DataTextField = "LName"
				eilnamecolumn.DataNavigateUrlField = "LName"
				eilnamecolumn.DataNavigateUrlFormatString = "eidefault.aspx?dispdir=true&eiptsi={0}"

 eidatalistresultslist2.AllowSorting = True
 eidatalistresultslist2.AutoGenerateColumns = False
 ' Clearing first means the grid only ever holds these three columns, even when this runs again on
 ' a postback.
 eidatalistresultslist2.Columns.Clear
 eidatalistresultslist2.Columns.Add(eiidcolumn)
 eidatalistresultslist2.Columns.Add(eifnamecolumn)
 eidatalistresultslist2.Columns.Add(eilnamecolumn)

 ' eiddview wraps the same table, so the header row removed above is absent from the grid.
 eidatalistresultslist2.DataSource = eiddview
 eidatalistresultslist2.DataBind()
 End If

 ' Evaluates the data-binding expressions inside the list frame in both views, including the
 ' target URL just computed.
 eidataframediv1.DataBind()

 End Sub

''' <summary>
''' PreLoad runs before click events, so the URL set by EIDATAASPX is already current for this
''' postback when the redirect uses it.
''' </summary>
Protected Sub eidatalistresultslistbutton1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles eidatalistresultslistbutton1.Click
Response.Redirect(eidataresultslistbutton1targeturl)
End Sub
End Class
