' Serves a full-text search page over Windows Indexing Service catalogs, using the late-bound
' ixsso.Query and ixsso.Util COM objects and filling ADO.NET tables from their recordsets. On
' every request Page_PreLoad first calls readsettingsfiles, which loads the sorted key/value
' settings into the fields and validates the session's current area path (Session "eiptsi"). On a
' first load it fills the dropdowns and lists the catalogs found in the registry. It then runs the
' license or trial check and calls checkthispagename, which, in results mode, runs
' eisearchresultlist, then EISEARCHRESULTSASPX, then buildquery. Postback handlers change paging,
' sorting or view and call eisearchresultlist again, so every field that readsettingsfiles sets
' must be in place before any of them runs. Session carries the area path, the grid/preview mode,
' the chosen area label and the license flags between requests.
Imports System.Web.UI.WebControls
Imports System.Web.UI
Imports System.IO
Imports System.Data.OleDb

Partial Public Class eisearch
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Shown in help links with its first two characters removed, so "3.32" becomes "32" in the
    ''' documentation URL.
    ''' </summary>
    Dim eiver As String = "3.32"
    Dim einetloc As Boolean = False
    Dim eivirtpathtorootitem As String
    Dim eirealpath As String
    Dim eirealpathtoroot As String
    Dim eimyname As String = User.Identity.Name
    Dim eierrdesc As String
    ''' <summary>
    ''' Extensions from the filestoincludeinsearchoptions setting; they fill both extension
    ''' dropdowns and form the "*List" filter in buildquery.
    ''' </summary>
    Dim eifilestoincludeinsearchoptions() As String
    Dim eihomemenuitem As String
    Dim eithispage As String
    ''' <summary>
    ''' Area names from the secureareasbyloginname setting; a first entry of "placeholder" means no
    ''' secure areas in readsettingsfiles.
    ''' </summary>
    Dim eisecureareasbyloginname() As String
    Dim eilabel1 As String = ""
    Dim eidefaultrootpath As String
    Dim eivirtpath As String
    ''' <summary>
    ''' Sorted raw lines of whichever .ini file readsettingsfiles read last.
    ''' </summary>
    Dim eisettings() As String
    ''' <summary>
    ''' Values kept in step with eisettingvar: index i of both arrays comes from line i of the
    ''' sorted eisettings, so a BinarySearch hit in eisettingvar indexes straight into this array.
    ''' </summary>
    Dim eisettingval() As String
    Dim eisettingvar() As String
    Dim eiresultsperpage() As String
    ''' <summary>
    ''' Folder names such as "01~Reports" are shown as "Reports"; the default "~" is replaced by the
    ''' orderingchar setting.
    ''' </summary>
    Dim eiorderingchar As String = "~"
    ''' <summary>
    ''' Set to 6 in results mode and to 99 in error mode by checkthispagename.
    ''' </summary>
    Dim eipagetype As Integer
    Dim eifilelistbackcolour1 As String = ""
    Dim eifilelistbackcolour2 As String = ""
    Dim eifilestoignore() As String
    Dim eidirectoriestoignore() As String
    ''' <summary>
    ''' Checked and reset to 0 by checkthispagename before it runs a search.
    ''' </summary>
    Dim exitsub As Integer = 0
    ''' <summary>
    ''' Zero-based index of the last result page, set by EISEARCHRESULTSASPX and used to disable the
    ''' Next links.
    ''' </summary>
    Dim eitotalpages As Integer
    ''' <summary>
    ''' When True, buildquery treats the whole input as one exact phrase; it is not kept across
    ''' postbacks and is set again from the query string or from a quote in the search box.
    ''' </summary>
    Dim eiphrase As Boolean
    Protected Sub Page_PreLoad(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.PreLoad

        ' Must come first: the dropdown filling below reads the extension and results-per-page
        ' arrays it sets, and it may redirect away when settings are missing or the area path is
        ' refused.
        readsettingsfiles()

        If Not IsPostBack Then
            ' 0 selects the preview list and 1 the grid; eisearchresultslistbutton1_Click flips
            ' it.
            Session("gridview") = 0

            ' "*" matches any extension and "*List" limits results to the configured extensions;
            ' buildquery tests for these two values literally.
            eisearchdropdown1.Items.Add("*")
            eisearchdropdown1.Items.Add("*List")
            For Each eicat1filetype As String In eifilestoincludeinsearchoptions
                eisearchdropdown1.Items.Add(LCase(eicat1filetype))
            Next
            eisearchdropdown1.DataBind()

            For Each eifilesperpagex As String In eiresultsperpage
                eisearchresultslistdropdown1.Items.Add(eifilesperpagex)
            Next
            eisearchresultslistdropdown1.DataBind()


            eisearchresultslistdropdown3.Items.Add("Rank")
            eisearchresultslistdropdown3.Items.Add("Last Updated")
            ' The shown text differs from the value here because the value is passed straight to
            ' the ixsso SortBy property and must name the index column; the other sort items use
            ' their text as the column name.
            eisearchresultslistdropdown3.Items.FindByText("Last Updated").Value = "Write"
            eisearchresultslistdropdown3.Items.Add("FileName")
            eisearchresultslistdropdown3.Items.Add("Path")
            eisearchresultslistdropdown3.Items.Add("Size")
            eisearchresultslistdropdown3.DataBind()

            eisearchresultslistdropdown4.Items.Add("*")
            eisearchresultslistdropdown4.Items.Add("*List")
            For Each eicat1filetype As String In eifilestoincludeinsearchoptions
                eisearchresultslistdropdown4.Items.Add(LCase(eicat1filetype))
            Next
            eisearchresultslistdropdown4.DataBind()

            eisearchresultslistdropdown5.Items.Add("Ascending")
            eisearchresultslistdropdown5.Items.Add("Descending")
            eisearchresultslistdropdown5.DataBind()

            ' Placeholder page list; EISEARCHRESULTSASPX rebuilds it from the result count.
            eisearchresultslistdropdown6.Items.Add("1")
            eisearchresultslistdropdown6.DataBind()

            eisearchresultslistdropdown1.SelectedIndex = 0
            eisearchresultslistdropdown3.SelectedIndex = 0
            eisearchresultslistdropdown5.SelectedIndex = 0
            eisearchresultslistdropdown6.SelectedIndex = 0

            ' Returning false in the client handler keeps these buttons from posting back; they
            ' only resize panels in the browser.
            eisearchbutton1advf.Attributes.Add("OnClick", "eibardiv2heightadjf(); return false;")
            eisearchbutton1catsf.Attributes.Add("OnClick", "eibardiv3heightadjf(); return false;")

            eionlineguidesbarbutton1f.Attributes.Add("OnClick", "window.open(""http://www.obronix.example/eibody.aspx?eitp=eibody&eiptsi=e%7ESupport%2FDocumentation%2FEasySearch%2F" + eiver.Remove(0, 2) + "%2FDocument%20Owners%20Guide""); return false;")

            ' The admin button is shown only when the process identity is granted write on
            ' eisettings.ini, as judged by caniaccessfile's reading of the file's ACL.
            If caniaccessfile(MapPath("eisettings.ini"), True) = True Then

                eiadminoptionsbarbutton1f.Visible = True
                eionlineguidesbarbutton1f.Visible = True

                ' The home menu item is encoded with escapehandle "OUT" so slashes and spaces
                ' survive as a query-string value.
                eiadminoptionsbarbutton1f.Attributes.Add("OnClick", "window.open(""eibuild.aspx?eiadmin=true&eiptsi=" + escapehandle(eihomemenuitem, "OUT") + "&searchform=1""); return false;")

                eionlineguidesbarbutton1f.Attributes.Add("OnClick", "window.open(""http://www.obronix.example/eidefault.aspx?eitp=eidefault&eiptsi=e%7ESupport%2FDocumentation%2FEasySearch%2F" + eiver.Remove(0, 2) + """); return false;")
            End If

            Try
                ' If the Catalogs key is absent, OpenSubKey returns Nothing and the GetSubKeyNames
                ' call throws, so control goes to the Catch below, which disables the search
                ' controls.
                If Not My.Computer.Registry.LocalMachine.OpenSubKey("SYSTEM\CurrentControlSet\Control\ContentIndex\Catalogs\").GetSubKeyNames Is Nothing Then
                    Dim objIndexadmin As New CIODMLib.AdminIndexServerClass
                    Dim eiscopes() As String
                    Dim eisearchbar3listbox1f_eicat1name As String
                    eisearchbar3listbox1f.Items.Clear()
                    ' The site's own catalog is expected to be named after the application folder
                    ' plus "Cat", so a folder "intranet" gives "intranetCat".
                    eisearchbar3listbox1f_eicat1name = My.Computer.FileSystem.GetDirectoryInfo(MapPath(".")).Name + "Cat"
                    For Each eisearchbar3listbox1f_keyname As String In My.Computer.Registry.LocalMachine.OpenSubKey("SYSTEM\CurrentControlSet\Control\ContentIndex\Catalogs\").GetSubKeyNames
                        For Each eisearchbar3listbox1f_scopevalname As String In My.Computer.Registry.LocalMachine.OpenSubKey("SYSTEM\CurrentControlSet\Control\ContentIndex\Catalogs\" + eisearchbar3listbox1f_keyname + "\Scopes").GetValueNames
                            ' Each scope value is a comma-separated string; only its first field
                            ' is tested, against the catalog name plus "RootScope", e.g.
                            ' "intranetCatRootScope".
                            eiscopes = My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\SYSTEM\CurrentControlSet\Control\ContentIndex\Catalogs\" + eisearchbar3listbox1f_keyname + "\Scopes", eisearchbar3listbox1f_scopevalname, Nothing).Split(",")
                            ' A catalog is added once for each scope value that matches, so a
                            ' catalog with two matching scopes shows up twice.
                            If eisearchbar3listbox1f_keyname <> "" And eiscopes(0) = eisearchbar3listbox1f_eicat1name + "RootScope" Then
                                eisearchbar3listbox1f.Items.Add(eisearchbar3listbox1f_keyname)
                                ' The site's own catalog is relabelled and followed by a "This
                                ' Area only" entry; EISEARCHRESULTSASPX maps both labels back to
                                ' that catalog, the second with a scope limited to the current
                                ' area.
                                If eisearchbar3listbox1f_keyname = eisearchbar3listbox1f_eicat1name Then
                                    eisearchbar3listbox1f.Items.FindByText(eisearchbar3listbox1f_keyname).Selected = "True"
                                    eisearchbar3listbox1f.Items.FindByText(eisearchbar3listbox1f_keyname).Text = "All Intranet Areas"
                                    Dim newitem As New ListItem
                                    newitem.Text = "This Area only"
                                    eisearchbar3listbox1f.Items.Add(newitem)
                                End If
                                ' The panel must already hold a height such as "40px"; the number
                                ' before "p" is taken, and VB's + then adds the string "12"
                                ' numerically, so 40 becomes "52px" and each listed catalog grows
                                ' the panel by 12 pixels.
                                Dim eibardiv3heightx As Integer = eibardiv3f.Style.Item("height").Split("p")(0)
                                eibardiv3f.Style.Item("height") = eibardiv3heightx + "12" & "px"
                                eisearchbar3listbox1f.Rows = eisearchbar3listbox1f.Rows + 1
                            End If
                        Next
                    Next
                    ' No catalog matched the root-scope rule, so a placeholder is shown and the
                    ' search entry controls are hidden.
                    If eisearchbar3listbox1f.Items.Count < 1 Then
                        eisearchbar3listbox1f.Items.Add("No Locations")
                        eisearchvalue1f.Visible = False
                        eisearchbutton1f.Visible = False
                        eisearchbutton1advf.Visible = False
                        eisearchbutton1catsf.Visible = False
                    End If
                Else
                    eisearchbar3listbox1f.Items.Add("No Locations")
                    eisearchvalue1f.Visible = False
                    eisearchbutton1f.Visible = False
                    eisearchbutton1advf.Visible = False
                    eisearchbutton1catsf.Visible = False
                End If
                ' Reached only when the registry walk threw nothing; any exception lands in the
                ' Catch, which disables instead.
                eisearchbutton1f.Enabled = True
                eisearchvalue1f.Enabled = True
            Catch ex As Exception
                eisearchbutton1f.Enabled = False
                eisearchvalue1f.Enabled = False
                eisearchbutton1advf.Enabled = False
                eisearchbutton1catsf.Enabled = False
            End Try

            eiadminoptionsbarbutton1f.DataBind()
            eionlineguidesbarbutton1f.DataBind()


            eihelpdiv1.Visible = False

            ' A "frombody" parameter means another page sent the user here with a ready search;
            ' its text is converted to Boolean for the comparison below.
            If Request.QueryString("frombody") <> "" Then
                If Request.QueryString("frombody") = True Then
                    eisearchresultsdiv1.Visible = True

                    ' Setting eithispage is what makes checkthispagename run the search on this
                    ' first load; without it only the empty form is shown.
                    eithispage = "EISEARCHRESULTS.ASPX"

                    If Request.QueryString("eiptsi") <> "" Then
                        Session("eiptsi") = Request.QueryString("eiptsi")
                    End If

                    If Request.QueryString("searchvalue") <> "" Then
                        eisearchvalue1f.Text = Request.QueryString("searchvalue")
                    End If

                    If Request.QueryString("phrase") <> "" Then
                        eiphrase = Request.QueryString("phrase")
                    End If

                    If Request.QueryString("searchcheck1") <> "" Then
                        ' The query-string text is converted to Boolean for the checkbox that adds
                        ' filename and path matches in buildquery.
                        eisearchcheckbox1.Checked = Request.QueryString("searchcheck1")
                    End If

                    If Request.QueryString("area") <> "" Then
                        ' The area value must match an item value in the catalog list for the
                        ' selection to take.
                        eisearchbar3listbox1f.SelectedValue = Request.QueryString("area")
                    End If

                    If Request.QueryString("limitext") <> "" Then
                        ' The extension must already be an item of both dropdowns, which were
                        ' filled from the settings above.
                        eisearchdropdown1.Items.FindByValue(Request.QueryString("limitext")).Selected = True
                        eisearchresultslistdropdown4.SelectedValue = Request.QueryString("limitext")
                    Else
                        eisearchresultslistdropdown4.SelectedIndex = 0
                    End If
                    ' In results-only mode the search form and the admin and guide buttons are
                    ' hidden.
                    eisearchimage1.Visible = False
                    eisearchform1.Visible = False
                    eiadminoptionsbarbutton1f.Visible = False
                    eionlineguidesbarbutton1f.Visible = False
                Else
                    eisearchresultslistdropdown4.SelectedIndex = 0
                End If
            End If


        Else
            ' On postbacks the results panel stays visible; the search itself is run by the event
            ' handlers, because eithispage is only set on a first load and checkthispagename does
            ' not search without it.
            eisearchresultsdiv1.Visible = True
        End If

        ' On a first load both this inner block and the block after it run the license check and
        ' checkthispagename, so each runs twice per first request.
        If Not IsPostBack Then
            If IsPostBack = False Then
                ' A valid license clears the trial banner; failing that a running trial sets trial
                ' flags; an expired trial has already been redirected by eitrialvalid before
                ' checkthispagename is reached.
                If liccheck() = True Then
                    Session("eitrialstatus") = ""
                    checkthispagename()
                ElseIf eitrialvalid() = True Then
                    Session("eitrial") = True
                    Session("eiportal") = True
                    checkthispagename()
                Else
                    checkthispagename()
                End If
            End If
            If liccheck() = True Then
                Session("eitrialstatus") = ""
                checkthispagename()
            ElseIf eitrialvalid() = True Then
                Session("eitrial") = True
                Session("eiportal") = True
                checkthispagename()
            Else
                checkthispagename()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Moves install-date and serial values into the product's key under HKLM SOFTWARE, then tests
    ''' the stored serial against several tier codes, each of which sets session feature flags;
    ''' every registry step has its own empty Catch, so one refused registry write does not stop the
    ''' next.
    ''' </summary>
    Private Function liccheck() As Boolean
        Try
            ' Records the application folder's name as a value under the product key.
            My.Computer.Registry.SetValue("HKEY_LOCAL_MACHINE\SOFTWARE\EasyIntranet", My.Computer.FileSystem.GetName(MapPath(".")), 0)

            ' An install date found under the Windows Uninstall key is moved to the product key
            ' and the Uninstall subkey removed.
            If My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall\{7A31307A-7A0C-490A-A495-D98CD889E6F4}", "insstdatte", Nothing) <> "" Then
                My.Computer.Registry.SetValue("HKEY_LOCAL_MACHINE\SOFTWARE\EasyIntranet", "insstdatte", DateTime.Now.Date.ToString)
                My.Computer.Registry.LocalMachine.DeleteSubKey("HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall\{7A31307A-7A0C-490A-A495-D98CD889E6F4}")
            End If
        Catch

        End Try
        Try
            ' With no install date on record, today is written, which starts the 30-day window
            ' that eitrialvalid reads.
            If My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\EasyIntranet", "insstdatte", Nothing) = "" Then
                My.Computer.Registry.SetValue("HKEY_LOCAL_MACHINE\SOFTWARE\EasyIntranet", "insstdatte", DateTime.Now.Date.ToString)
            End If
        Catch

        End Try

        Try
            ' A serial kept under another vendor path is copied into the per-site key, and that
            ' older key is deleted.
            If My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\ObroNix\EasyIntranet\" + My.Computer.FileSystem.GetName(MapPath(".")), "SerialNumber", Nothing) <> "" Then
                My.Computer.Registry.SetValue("HKEY_LOCAL_MACHINE\SOFTWARE\EasyIntranet\" + My.Computer.FileSystem.GetName(MapPath(".")), "SerialNumber", My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\ObroNix\EasyIntranet\" + My.Computer.FileSystem.GetName(MapPath(".")), "SerialNumber", Nothing))
                My.Computer.Registry.LocalMachine.DeleteSubKey("HKEY_LOCAL_MACHINE\SOFTWARE\ObroNix")
            End If
        Catch
        End Try
        Try

            ' license.ini is written by eihelpsubmitbutton1_Click; its contents become the serial
            ' and the file is deleted so it is read once.
            If My.Computer.FileSystem.FileExists(MapPath("license.ini")) = True Then
                My.Computer.Registry.SetValue("HKEY_LOCAL_MACHINE\SOFTWARE\EasyIntranet\" + My.Computer.FileSystem.GetName(MapPath(".")), "SerialNumber", My.Computer.FileSystem.ReadAllText(MapPath("license.ini")))
                My.Computer.FileSystem.DeleteFile(MapPath("license.ini"))
            End If
        Catch
        End Try
        Try
            ' With no serial stored, a fixed default serial is written so validatekey1 always has
            ' a value to compare.
            If My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\EasyIntranet\" + My.Computer.FileSystem.GetName(MapPath(".")), "SerialNumber", Nothing) = "" Then
                My.Computer.Registry.SetValue("HKEY_LOCAL_MACHINE\SOFTWARE\EasyIntranet\" + My.Computer.FileSystem.GetName(MapPath(".")), "SerialNumber", "EI1.1Q-WERTM-SNBGA-SITE1-XTLL2")
            End If
        Catch
        End Try


        ' Each tier code passed to validatekey1 gives a different expected serial; the flags only
        ' accumulate and are never cleared here, so any matching code leaves its flags set for the
        ' session.
        If validatekey1("", 3526) = True Then
            Session("eisearch") = True
        End If
        If validatekey1("", 6969) = True Then
            Session("eistd") = True
        End If
        If validatekey1("", 1345) = True Then
            Session("eistd") = True
            Session("eiportal") = True
        End If
        If validatekey1("", 4942) = True Then
            Session("eistd") = True
            Session("eipro") = True
            Session("eisearch") = True
        End If

        If validatekey1("", 2394) = True Then
            Session("eistd") = True
            Session("eipro") = True
            Session("eiportal") = True
            Session("eisearch") = True
        End If

        Dim eilicok As Boolean

        ' A standard flag means licensed; a search-only flag redirects to this same page, which
        ' ends the current response; anything else returns False so the caller tries the trial.
        If Session("eistd") = True Then
            eilicok = True
        ElseIf Session("eisearch") = True Then
            Response.Redirect("eisearch.aspx")
        Else
            eilicok = False
        End If
        liccheck = eilicok

    End Function
    ''' <summary>
    ''' Derives an expected serial from the server's local address and varkey and compares it with
    ''' the stored serial. Any runtime error, such as a short address or an index past the end of
    ''' seperatekey, jumps to label 10 and leaves the default result False.
    ''' </summary>
    Private Function validatekey1(ByVal seperatekey As String, ByVal varkey As Integer) As Boolean
        On Error GoTo 10
        Dim eiserialreg As String = My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\EasyIntranet\" + My.Computer.FileSystem.GetName(MapPath(".")), "SerialNumber", Nothing)
        Dim eikeycode As String
        Dim eikeycode2 As String
        Dim eikeyarray() As Char
        Dim eikeyreplace As String
        Dim eikeyarray2() As Char
        Dim eihostname As String
        ' One fixed server address returns True at once without comparing any serial.
        If Request.ServerVariables("local_addr") = "203.0.113.10" Then
            validatekey1 = True
            Exit Function
        End If
        eihostname = Request.ServerVariables("local_addr")
        ' The IPv6 loopback is replaced by the IPv4 loopback so the split below yields four parts;
        ' any other IPv6 address has no fourth dotted part and ends in the error path.
        If eihostname = "::1" Then
            eihostname = "127.0.0.1"
        End If
        Dim eihostarray() As String = eihostname.Split(".")
        ' The four octets are combined with fixed constants into one number; these constants are
        ' part of the key scheme, so changing any of them changes every valid serial.
        eikeycode = CLng(456525 + Int(eihostarray(0) * 15472 + 256565 + (2565565 + Int(eihostarray(2) * 7719)) + 689797 + Int(eihostarray(1) * 15472 + (858457 + Int(eihostarray(3) * 7719) * 124) * 658) * 953))
        ' Multiplying by varkey makes each tier code produce its own digit string; a product too
        ' large for Long raises an error and returns False.
        eikeycode2 = CLng(eikeycode) * varkey
        eikeyarray = eikeycode2.ToCharArray
        ' The candidate serial starts with a fixed ten-character prefix to which one character per
        ' digit is appended.
        eikeyreplace = "EI1.1QWERT"
        Dim eikeycode3 As Integer
        Dim eikeynum2 As Integer
        For Each Item As Char In eikeyarray
            eikeycode3 = eikeycode3 + 1
            ' Each digit picks a character from seperatekey: the first nine digits index positions
            ' 0 to 9 directly, later ones are shifted by 9, so seperatekey needs at least 19
            ' characters.
            eikeynum2 = Int(Val(Item))
            If eikeycode3 > 9 Then
                eikeyreplace = eikeyreplace + seperatekey.Chars(eikeynum2 + 9)
            Else
                eikeyreplace = eikeyreplace + seperatekey.Chars(eikeynum2)
            End If

        Next
        eikeyarray2 = eikeyreplace
        eikeycode = ""
        eikeycode3 = 0
        ' Takes characters 0 to 25 and puts a hyphen after indexes 5, 10, 15 and 20, giving a
        ' first group of six and four groups of five; a candidate shorter than 26 characters
        ' raises an error here and returns False.
        Do
            eikeycode = eikeycode + eikeyarray2.GetValue(eikeycode3)
            If eikeycode3 = 5 Then
                eikeycode = eikeycode + "-"
            End If
            If eikeycode3 = 10 Then
                eikeycode = eikeycode + "-"
            End If
            If eikeycode3 = 15 Then
                eikeycode = eikeycode + "-"
            End If
            If eikeycode3 = 20 Then
                eikeycode = eikeycode + "-"
            End If
            eikeycode3 = eikeycode3 + 1
        Loop Until eikeycode3 > 25
        ' The comparison is exact and case-sensitive; a missing registry value never equals the
        ' built key.
        If eiserialreg = eikeycode Then
            validatekey1 = True
        Else
            validatekey1 = False
        End If
10:
    End Function
    Private Function eitrialvalid() As Boolean
        'EXPIRED OR VALID
        Dim eidatenow As DateTime = DateTime.Now
        Dim dateinst As Date = eidatenow.Date
        ' The stored date text is converted with the current culture; a missing value converts to
        ' the earliest Date, which makes the trial count as expired.
        dateinst = My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\EasyIntranet", "insstdatte", Nothing)
        ' The trial runs 30 days from install: installed on day D, it shows the "expires today"
        ' banner on day D+30.
        Dim dateinstexpire As Date = dateinst.AddDays(30)
        If dateinstexpire = DateTime.Now.Date Then
            Session("eitrialstatus") = "TRIAL EXPIRES TODAY"
            eitrialvalid = True
            Exit Function
        End If

        ' DateTime.CompareTo returns 1 only when today is later than the expiry, so every day up
        ' to D+30 counts as valid and D+31 redirects to the error page.
        If DateTime.Now.Date.CompareTo(dateinst.AddDays(30)) <> 1 Then
            Session("eitrialstatus") = "This trial version expires on:&nbsp;" & dateinst.AddDays(30)
            eitrialvalid = True
        Else
            Session("eitrialstatus") = "TRIAL EXPIRED"
            Response.Redirect("eierror.aspx?error=nolicense")
            eitrialvalid = False
        End If

    End Function

    ''' <summary>
    ''' Routes by eithispage: results mode runs the search, error mode shows the error text and
    ''' returns without binding, and any other mode only data-binds the page.
    ''' </summary>
    Private Sub checkthispagename()
        If eithispage = "EISEARCHRESULTS.ASPX" Then
            eipagetype = 6
            If exitsub = 1 Then
                exitsub = 0
                Exit Sub
            End If
            If exitsub <> 1 Then
                eisearchresultlist()
            ElseIf exitsub = 1 Then
                exitsub = 0
                Exit Sub
            End If
        ElseIf eithispage = "EIERROR.ASPX" Then
            ' Changing server control IDs changes the id attributes they render with.
            eibody5.ID = "eibody1"
            eipagetype = 99
            EIERRORASPX()
            Exit Sub
        End If
        Me.Page.DataBind()
    End Sub
    Protected Sub eisearchresultslistbutton1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles eisearchresultslistbutton1.Click
        ' Toggles between preview list and grid and relabels the button with the mode a further
        ' click will switch to; the search is rerun so the new view is bound.
        If Session("gridview") = 1 Then
            Session("gridview") = 0
            eisearchresultslistbutton1.Text = "Switch to Gridview"
        Else
            Session("gridview") = 1
            eisearchresultslistbutton1.Text = "Switch to Preview"
        End If
        eisearchresultlist()
    End Sub
    Protected Sub eisearchresultslistdropdown1_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles eisearchresultslistdropdown1.SelectedIndexChanged
        ' Changing results per page invalidates the current page number, so paging restarts at
        ' page 1.
        eisearchresultslistdropdown6.SelectedIndex = 0
        eisearchresultlist()
    End Sub
    Protected Sub eisearchresultslistdropdown3_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles eisearchresultslistdropdown3.SelectedIndexChanged
        eisearchresultslistdropdown6.SelectedIndex = 0
        eisearchresultlist()
    End Sub
    Protected Sub eisearchresultslistdropdown4_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles eisearchresultslistdropdown4.SelectedIndexChanged
        ' Keeps the extension dropdown in the search form in step, since buildquery reads only
        ' eisearchresultslistdropdown4.
        eisearchdropdown1.SelectedValue = eisearchresultslistdropdown4.SelectedValue
        eisearchresultslistdropdown6.SelectedIndex = 0
        eisearchresultlist()
    End Sub
    Protected Sub eisearchresultslistdropdown5_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles eisearchresultslistdropdown5.SelectedIndexChanged
        eisearchresultslistdropdown6.SelectedIndex = 0
        eisearchresultlist()
    End Sub
    Protected Sub eisearchresultslistdropdown6_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles eisearchresultslistdropdown6.SelectedIndexChanged
        eisearchresultlist()
    End Sub
    Protected Sub eisearchdropdown1_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles eisearchdropdown1.SelectedIndexChanged
        ' Only syncs the results-list filter; the search waits for the search button.
        eisearchresultslistdropdown4.SelectedValue = eisearchdropdown1.SelectedValue
    End Sub
    Protected Sub eisearchresultspageNumsLinkNEXT_Click(ByVal sender As Object, ByVal e As EventArgs) Handles eisearchresultspageNumsLinkNEXT.Click
        ' The new page number must already be an item of the page list; EISEARCHRESULTSASPX
        ' disables Next on the last page and Prev on page 1 so these stay in range.
        Dim eipagenumber As Integer = eisearchresultslistdropdown6.SelectedValue + 1
        eisearchresultslistdropdown6.SelectedValue = eipagenumber
        eisearchresultlist()
    End Sub
    Protected Sub eisearchresultspageNumsLinkPREV_Click(ByVal sender As Object, ByVal e As EventArgs) Handles eisearchresultspageNumsLinkPREV.Click
        Dim eipagenumber As Integer = eisearchresultslistdropdown6.SelectedValue - 1
        eisearchresultslistdropdown6.SelectedValue = eipagenumber
        eisearchresultlist()
    End Sub
    Protected Sub eisearchresultspageNumsLinkNEXT2_Click(ByVal sender As Object, ByVal e As EventArgs) Handles eisearchresultspageNumsLinkNEXT2.Click
        Dim eipagenumber As Integer = eisearchresultslistdropdown6.SelectedValue + 1
        eisearchresultslistdropdown6.SelectedValue = eipagenumber
        eisearchresultlist()
    End Sub
    Protected Sub eisearchresultspageNumsLinkPREV2_Click(ByVal sender As Object, ByVal e As EventArgs) Handles eisearchresultspageNumsLinkPREV2.Click
        Dim eipagenumber As Integer = eisearchresultslistdropdown6.SelectedValue - 1
        eisearchresultslistdropdown6.SelectedValue = eipagenumber
        eisearchresultlist()
    End Sub
    Protected Sub eisearchbutton1f_Click(ByVal sender As Object, ByVal e As EventArgs) Handles eisearchbutton1f.Click
        ' A fresh search resets results per page to its first option and the page to 1.
        eisearchresultslistdropdown1.SelectedIndex = 0
        eisearchresultslistdropdown6.SelectedIndex = 0
        eisearchresultlist()
    End Sub
    Protected Sub eisearchbutton2_Click(ByVal sender As Object, ByVal e As EventArgs) Handles eisearchbutton2.Click
        ' Operator dropdown values are inserted verbatim between the terms, so they need their own
        ' surrounding spaces for buildquery to recognise OR, AND and NOT.
        eisearchvalue1f.Text = eisearchvalue2.Text + eisearchdropdownlist1.SelectedValue + eisearchvalue3.Text + eisearchdropdownlist2.SelectedValue + eisearchvalue4.Text

    End Sub
    Protected Sub eisearchbutton3_Click(ByVal sender As Object, ByVal e As EventArgs) Handles eisearchbutton3.Click
        ' Wrapping in quotes makes eisearchresultlist switch to phrase mode when the search runs.
        eisearchvalue1f.Text = """" & eisearchvalue2.Text & """"
    End Sub
    Protected Sub eisearchbuttonclear_Click(ByVal sender As Object, ByVal e As EventArgs) Handles eisearchbuttonclear.Click
        eisearchvalue1f.Text = ""
        eisearchvalue2.Text = ""
        eisearchdropdownlist1.SelectedValue = ""
        eisearchvalue3.Text = ""
        eisearchdropdownlist2.SelectedValue = ""
        eisearchvalue4.Text = ""
        eisearchcheckbox1.Checked = "false"
        eisearchdropdown1.SelectedValue = "*"
        ' Keeps the advanced panel open after clearing.
        eibardiv2f.Style.Item("display") = "block"
    End Sub
    Protected Sub eihelpsubmitbutton1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles eihelpsubmitbutton1.Click
        ' Writes the entered key where liccheck picks it up and moves it into the registry on the
        ' next request.
        My.Computer.FileSystem.WriteAllText(Server.MapPath("") + "/license.ini", eihelpbuttoninput1.Text, False)
        Response.Redirect(Request.UrlReferrer.PathAndQuery)
    End Sub
    ''' <summary>
    ''' Builds an Indexing Service query string from the search box. It cleans the box's text in
    ''' place, so the cleaned text stays visible afterwards, then picks phrase, Boolean or free-text
    ''' form, optionally ORs in filename and path wildcard matches, and appends extension,
    ''' secure-area and ignored-file restrictions.
    ''' </summary>
    Private Function buildquery(ByVal searchval As String) As String
        eisearchvalue1f.Text = Trim(eisearchvalue1f.Text)
        ' Quotes, single quotes and parentheses from the user would upset the grouping built
        ' below; quotes and parentheses are dropped and single quotes doubled.
        eisearchvalue1f.Text = eisearchvalue1f.Text.Replace("""", "")
        eisearchvalue1f.Text = eisearchvalue1f.Text.Replace("'", "''")
        eisearchvalue1f.Text = eisearchvalue1f.Text.Replace("(", "").Replace(")", "")
        Dim eisearchvaluearray() As String = eisearchvalue1f.Text.Split(" ")
        eisearchvalue1f.Text = eisearchvalue1f.Text.Replace("""", "  ")
        ' One pass only: four spaces become two, not one.
        eisearchvalue1f.Text = eisearchvalue1f.Text.Replace("  ", " ")
        Dim eiquery As String = ""
        If eiphrase = True Then
            eisearchvalue1f.Text = eisearchvalue1f.Text.Replace(" OR ", " ")
            ' The opening "((" leaves one group open that the extension clause below closes; input
            ' "annual report" gives ((@all "annual report").
            eiquery = "((@all " + """" + eisearchvalue1f.Text + """)"
            If eisearchcheckbox1.Checked = True Then
                eiquery = eiquery + "|(#filename *" + eisearchvalue1f.Text + "*)"
                eiquery = eiquery + "|(#path *" + eisearchvalue1f.Text + "*)"
            End If
        Else
            ' Operators are recognised only as whole words between single spaces; lowercase ones
            ' are upper-cased first so both forms work.
            eisearchvalue1f.Text = eisearchvalue1f.Text.Replace(" or ", " OR ")
            eisearchvalue1f.Text = eisearchvalue1f.Text.Replace(" and ", " AND ")
            eisearchvalue1f.Text = eisearchvalue1f.Text.Replace(" not ", " NOT ")
            If eisearchvalue1f.Text.Contains(" AND ") Or eisearchvalue1f.Text.Contains(" NOT ") Then
                ' " AND NOT " is replaced before " AND " so it is not turned into "&, NOT"; "cat
                ' AND NOT dog" gives ((@all cat&!,dog).
                eiquery = "((@all " _
                    + eisearchvalue1f.Text.Replace(" OR ", "|,").Replace(" AND NOT ", "&!,").Replace(" AND ", "&,") + ")"
            Else
                ' Without AND or NOT a free-text $contents query is used, with OR mapped: "cat OR
                ' dog" gives (($contents cat|,dog).
                eiquery = "(($contents " + eisearchvalue1f.Text.Replace(" OR ", "|,") + ")"
            End If
            If eisearchcheckbox1.Checked = True Then
                ' Each term becomes its own wildcard match: "cat OR dog" adds |((#filename
                ' *cat*)|(#filename *dog*)); plain space-separated terms stay in one pattern such
                ' as *cat dog*.
                eiquery = eiquery + "|((#filename *" _
                    + eisearchvalue1f.Text.Replace(" OR ", "*)|(#filename *").Replace(" AND NOT ", "*)&!(#filename *").Replace(" AND ", "*)&(#filename *") _
                    + "*))"
                eiquery = eiquery + "|((#path *" _
                    + eisearchvalue1f.Text.Replace(" OR ", "*)|(#path *").Replace(" AND NOT ", "*)&!(#path *").Replace(" AND ", "*)&(#path *") _
                    + "*))"
            End If
        End If
        If eisearchresultslistdropdown4.SelectedValue = "*List" Then
            Dim eilimitextstring2 As String = ""
            Dim eilimitextstring As String
            For Each item As String In eifilestoincludeinsearchoptions
                eilimitextstring = item
                eilimitextstring2 = eilimitextstring2 + eilimitextstring + "|,"
            Next
            ' Trim removes only the trailing comma, so extensions doc and pdf give ") & #filename
            ' *.|(doc|,pdf|)".
            eiquery = eiquery + ") & #filename *.|(" + eilimitextstring2.Trim(",") + ")"
        Else
            ' A single choice gives ") & (#filename *.pdf)", and "*" gives "#filename *.*".
            eiquery = eiquery + ") & (#filename *." + eisearchresultslistdropdown4.SelectedValue + ")"
        End If

        Dim eiquery3 As String
        For Each item As String In eisecureareasbyloginname
            eiquery3 = item
            ' Results whose path contains any secure-area name are excluded here;
            ' readsettingsfiles and the result links control access to those areas.
            eiquery = eiquery + " &! (#path *" + eiquery3 + "*)"
        Next

        Dim eiquery4 As String

        For Each item As String In eifilestoignore
            eiquery4 = item
            ' Ignored-file patterns from the settings are appended unchanged, so they may use the
            ' query language's wildcards.
            eiquery = eiquery + " &! (#filename " + eiquery4 + ")"
        Next
        buildquery = eiquery
    End Function
    Private Sub EIERRORASPX()
        eidefaulthtml.ID = "eidefaulthtmlz"
        If Request.QueryString("eierrdesc") <> "" Then
            ' The description comes from the query string, is upper-cased and is HTML-encoded
            ' before display.
            eierrdesc = UCase(Request.QueryString("eierrdesc"))
        End If
        eihelptext1.Text = Server.HtmlEncode(eierrdesc)
        eihelpdiv1.Disabled = False
        eihelpdiv1.Visible = True

    End Sub
    Private Sub eisearchresultlist()
        ' A lone "*" is treated as no keywords, which leads to the "contained no keywords"
        ' message.
        If eisearchvalue1f.Text = "*" Then
            eisearchvalue1f.Text = ""
        End If
        ' Any quote left in the box, as from eisearchbutton3_Click, switches buildquery to phrase
        ' mode for this run.
        If eisearchvalue1f.Text.Contains("""") Then
            eiphrase = True
        End If
        ' With several areas selected the last one wins; its text is kept in Session for the
        ' result labels.
        For Each Item As ListItem In eisearchbar3listbox1f.Items
            If Item.Selected = True Then
                eisearchbar3listbox1f.SelectedValue = Item.Text
                Session("eisearcharea") = Item.Text
            End If
        Next
        ' The selected value is passed as the catalog name; EISEARCHRESULTSASPX remaps the two
        ' synthetic area labels to the site catalog.
        EISEARCHRESULTSASPX(eisearchbar3listbox1f.SelectedValue)
    End Sub
    ''' <summary>
    ''' Runs two queries against the catalog: a first one with only FileName to count hits and
    ''' rebuild the page list, then, when there are hits, a second sorted one capped at the rows up
    ''' to the current page, whose earlier pages are removed. The remaining rows get display paths
    ''' and link paths and are bound to the preview list or the grid chosen by Session "gridview".
    ''' </summary>
    Protected Sub EISEARCHRESULTSASPX(eicat1name As String)
        eidefaulthtml.ID = "eidefaulthtmlx"
        Dim adp As New OleDbDataAdapter
        Dim eieirecord As DataTable = New DataTable
        Dim query As Object
        Dim utilObj As Object
        Dim rCount As Integer = 0
        query = Server.CreateObject("ixsso.Query")
        utilObj = Server.CreateObject("ixsso.Util")
        If eisearchbar3listbox1f.SelectedValue = "This Area only" Then
            eicat1name = My.Computer.FileSystem.GetDirectoryInfo(MapPath(".")).Name + "Cat"
            ' The scope is the physical root plus the session's area path with slashes turned to
            ' backslashes; "deep" includes subfolders.
            utilObj.AddScopeToQuery(query, eirealpathtoroot & Session("eiptsi").Replace("/", "\"), "deep")
        End If
        If eisearchbar3listbox1f.SelectedValue = "All Intranet Areas" Then
            eicat1name = My.Computer.FileSystem.GetDirectoryInfo(MapPath(".")).Name + "Cat"
        End If
        ' The old page count and page number are kept so the same page can be reselected when the
        ' count does not change.
        Dim eicountdropdown6items As Integer = eisearchresultslistdropdown6.Items.Count
        Dim eicurrentdisp As Integer = eisearchresultslistdropdown6.SelectedValue
        eisearchresultslistdropdown6.Items.Clear()
        Try
            query.Query = buildquery(eisearchvalue1f.Text)
            query.AllowEnumeration = True
            query.catalog = eicat1name
            query.Columns = "FileName"
            ' OleDbDataAdapter.Fill accepts an ADO recordset, which is how the COM query results
            ' become a DataTable.
            adp.Fill(eieirecord, query.CreateRecordset("nonsequential"))
            rCount = eieirecord.Rows.Count
            eieirecord.Dispose()
        Catch ex As Exception
            ' On a query error the message is shown and rCount stays 0, so the no-results branch
            ' below runs.
            eisearchresultsdiv1label2.Text = Server.HtmlEncode(ex.Message)
            eisearchresultslistdropdown6.Items.Add("1")
        End Try
        ' Integer pages from zero: 25 hits at 10 per page gives Fix(24/10)=2, pages 1 to 3; 20
        ' hits gives Fix(1.9)=1, pages 1 and 2; 0 hits gives Fix(-0.1)=0, one page.
        eitotalpages = Fix((rCount - 1) / eisearchresultslistdropdown1.SelectedValue)
        For i As Integer = 1 To eitotalpages + 1
            eisearchresultslistdropdown6.Items.Add(i)
        Next
        ' A changed page count means the old page may no longer exist, so selection returns to
        ' page 1.
        If eicountdropdown6items <> eisearchresultslistdropdown6.Items.Count Then
            eisearchresultslistdropdown6.SelectedIndex = 0
        Else
            eisearchresultslistdropdown6.Items.FindByValue(eicurrentdisp).Selected = True
        End If
        eisearchresultsdiv1label2.Width = "200"

        Dim eiarea1name As String
        ' A "This Area only" search is labelled with the area path itself; other searches use the
        ' chosen area's label.
        If Session("eisearcharea") = "This Area only" Then
            eiarea1name = "'" & Session("eiptsi")
        Else
            eiarea1name = "'" & Session("eisearcharea")
        End If
        If rCount <> 1 Then
            ' Page 2 at 10 per page with 25 hits shows "Results 11 - 20 of 25"; on page 3, 30 is
            ' at least 25, so the upper bound becomes the total: "Results 21 - 25 of 25".
            If eisearchresultslistdropdown6.SelectedValue * eisearchresultslistdropdown1.SelectedValue >= rCount Then

                eisearchresultsdiv1label2.Text = "Results  " & eisearchresultslistdropdown6.SelectedValue * eisearchresultslistdropdown1.SelectedValue - eisearchresultslistdropdown1.SelectedValue + 1 & "  -  " & rCount & "  of  " & rCount & "   for  '" & Server.HtmlEncode(eisearchvalue1f.Text) & "' in " & Server.HtmlEncode(eiarea1name) & "'"
            Else
                eisearchresultsdiv1label2.Text = "Results  " & eisearchresultslistdropdown6.SelectedValue * eisearchresultslistdropdown1.SelectedValue - eisearchresultslistdropdown1.SelectedValue + 1 & "  -  " & eisearchresultslistdropdown6.SelectedValue * eisearchresultslistdropdown1.SelectedValue & "  of  " & rCount & "   for  '" & Server.HtmlEncode(eisearchvalue1f.Text) & "' in " & Server.HtmlEncode(eiarea1name) & "'"
            End If
        Else
            eisearchresultsdiv1label2.Text = "One result found for " & Server.HtmlEncode(eisearchvalue1f.Text) & "' in " + Server.HtmlEncode(eiarea1name) + "'"
        End If
        ' With no hits the paging links are hidden and the list controls disabled; when the
        ' extension filter is not "*" they stay visible so the user can widen the filter.
        If rCount = 0 Then
            eisearchresultspageNumsLinkPREV.Visible = False
            eisearchresultspageNumsLinkNEXT.Visible = False
            eisearchresultspageNumsLinkPREV2.Visible = False
            eisearchresultspageNumsLinkNEXT2.Visible = False

            eisearchresultslistbutton1.Enabled = False
            eisearchresultslistdropdownlabel1.Enabled = False
            eisearchresultslistdropdown1.Enabled = False
            eisearchresultslistdropdownlabel3.Enabled = False
            eisearchresultslistdropdown3.Enabled = False
            If eisearchresultslistdropdown4.SelectedIndex < 1 Then
                eisearchresultslistbutton1.Visible = False
                eisearchresultslistdropdownlabel1.Visible = False
                eisearchresultslistdropdown1.Visible = False
                eisearchresultslistdropdownlabel3.Visible = False
                eisearchresultslistdropdown3.Visible = False
                eisearchresultslistdropdownlabel4.Visible = False
                eisearchresultslistdropdown4.Visible = False
                eisearchresultslistdropdownlabel5.Visible = False
                eisearchresultslistdropdown5.Visible = False
                eisearchresultslistdropdownlabel6.Visible = False
                eisearchresultslistdropdown6.Visible = False
            End If
            eisearchresultslistdropdownlabel5.Enabled = False

            eisearchresultslistdropdown5.Enabled = False
            eisearchresultslistdropdownlabel6.Enabled = False
            eisearchresultslistdropdown6.Enabled = False
            If eisearchvalue1f.Text = "" Then
                eisearchresultslistdropdownlabel4.Visible = False
                eisearchresultslistdropdown4.Visible = False
                eisearchresultsdiv1label2.Text = "Your search contained no keywords."

            Else
                If Session("eisearcharea") = "This Area only" Then
                    eiarea1name = "'" & Session("eiptsi")
                Else
                    eiarea1name = "'" & Session("eisearcharea")
                End If
                eisearchresultsdiv1label2.Text = "Your search for '" & Server.HtmlEncode(eisearchvalue1f.Text) & "' in " + Server.HtmlEncode(eiarea1name) + "' returned no results."
            End If
        Else
            eisearchresultspageNumsLinkPREV.Visible = True
            eisearchresultspageNumsLinkPREV2.Visible = True
            eisearchresultspageNumsLinkNEXT.Visible = True
            eisearchresultspageNumsLinkNEXT2.Visible = True
            eisearchresultspageNumsLinkPREV.Enabled = True
            eisearchresultspageNumsLinkPREV2.Enabled = True
            eisearchresultspageNumsLinkNEXT.Enabled = True
            eisearchresultspageNumsLinkNEXT2.Enabled = True
            ' Prev is off on page 1 and Next is off when the page number minus one equals
            ' eitotalpages, the last page.
            If eisearchresultslistdropdown6.SelectedValue = 1 Then
                eisearchresultspageNumsLinkPREV.Enabled = False
                eisearchresultspageNumsLinkPREV2.Enabled = False
            End If
            If eisearchresultslistdropdown6.SelectedValue - 1 = eitotalpages Then
                eisearchresultspageNumsLinkNEXT.Enabled = False
                eisearchresultspageNumsLinkNEXT2.Enabled = False
            End If


            eisearchresultslistbutton1.Enabled = True
            eisearchresultslistdropdownlabel1.Enabled = True
            eisearchresultslistdropdown1.Enabled = True
            eisearchresultslistdropdownlabel3.Enabled = True
            eisearchresultslistdropdown3.Enabled = True
            eisearchresultslistdropdownlabel4.Enabled = True
            eisearchresultslistdropdown4.Visible = True
            eisearchresultslistdropdownlabel5.Enabled = True
            eisearchresultslistdropdown5.Enabled = True
            eisearchresultslistdropdownlabel6.Enabled = True
            eisearchresultslistdropdown6.Enabled = True

            Dim eieirecord2 As DataTable = New DataTable
            ' The view wraps the still-empty table, so it shows whatever rows the fill and
            ' trimming below leave in it.
            Dim eieirecordview As New DataView(eieirecord2)

            Dim adp2 As New OleDbDataAdapter
            Dim query2 As Object


            query2 = Server.CreateObject("ixsso.Query")

            If eisearchbar3listbox1f.SelectedValue = "This Area only" Then
                eicat1name = My.Computer.FileSystem.GetDirectoryInfo(MapPath(".")).Name + "Cat"
                utilObj.AddScopeToQuery(query2, eirealpathtoroot & Session("eiptsi").Replace("/", "\"), "deep")

            End If
            ' The second query reuses the text built for the first, so buildquery is not run twice
            ' and the box is not cleaned twice.
            query2.query = query.query
            query.reset()
            Try
                query2.AllowEnumeration = True
                query2.catalog = eicat1name
                query2.Columns = "FileName, Path, Size, Write, Rank, Characterization"
                ' For Rank, "Ascending" sorts descending so the best matches come first; every
                ' other column sorts in the direction named.
                If UCase(eisearchresultslistdropdown3.SelectedValue) = UCase("Rank") Then
                    If UCase(eisearchresultslistdropdown5.SelectedValue) = UCase("Ascending") Then
                        query2.SortBy = eisearchresultslistdropdown3.SelectedValue + "[d]"
                    Else
                        query2.SortBy = eisearchresultslistdropdown3.SelectedValue + "[a]"
                    End If
                Else
                    If UCase(eisearchresultslistdropdown5.SelectedValue) = UCase("Ascending") Then
                        query2.SortBy = eisearchresultslistdropdown3.SelectedValue + "[a]"
                    Else
                        query2.SortBy = eisearchresultslistdropdown3.SelectedValue + "[d]"
                    End If

                End If
                ' Only rows up to the end of the current page are fetched: page 3 at 10 per page
                ' asks for 30.
                query2.MaxRecords = eisearchresultslistdropdown6.SelectedValue * eisearchresultslistdropdown1.SelectedValue
                adp2.Fill(eieirecord2, query2.CreateRecordset("nonsequential"))
                query2.reset()
            Catch ex As Exception
            End Try
            ' Path2 holds the link target and Pathx keeps the raw path, while Path is rewritten
            ' below into a readable folder trail.
            Dim eipath2column As DataColumn = New DataColumn()
            eipath2column.ColumnName = "Path2"
            eieirecord2.Columns.Add(eipath2column)

            Dim eipathxcolumn As DataColumn = New DataColumn()
            eipathxcolumn.ColumnName = "Pathx"
            eieirecord2.Columns.Add(eipathxcolumn)
            If eisearchresultslistdropdown6.SelectedValue > 1 Then
                ' Drops the earlier pages: page 3 at 10 per page removes indexes 0 to 19, leaving
                ' rows 21 to 30.
                For x2 As Integer = 0 To CInt((eisearchresultslistdropdown6.SelectedValue - 1) * eisearchresultslistdropdown1.SelectedValue - 1)
                    eieirecord2.Rows.RemoveAt(0)
                Next
            End If

            eieirecord2.AcceptChanges()

            Dim eifolderstring As String

            For Each row As DataRow In eieirecord2.Rows
                row("Path2") = row("Path")
                row("Pathx") = row("Path")
                Dim eifilenamezero As String = LCase(row("FileName"))
                Dim eifilepathzero As String = LCase(row("Path"))
                Dim eifilepath As String
                If row("Characterization").ToString.Length = 0 Then
                    row("Characterization") = "No Relevant Content"
                End If
                ' Paths are lower-cased and the application's physical folder removed, leaving a
                ' path relative to the site.
                eifilepath = eifilepathzero.Replace(LCase(MapPath("") + "\"), "")
                Dim eisecureapathaccess As Boolean = False

                ' A remaining double backslash marks a network location, which is linked by its
                ' raw path instead of through the area pages.
                If eifilepath.Contains("\\") Then
                    einetloc = True
                    row("Path2") = eifilepath
                Else

                    eifilepath = eifilepath.Replace("\", "/")
                    ' The root folder setting is removed so the link path is relative to the
                    ' configured root, then encoded for a query string.
                    eifilepath = eifilepath.Replace(LCase(eidefaultrootpath), "")
                    eifilepath = eifilepath.TrimEnd("/")
                    eifilepath = eifilepath.TrimEnd("%")
                    row("Path2") = escapehandle(eifilepath, "out")

                    ' A path as long as the file name means the file sits directly in the root.
                    If eifilepath.Length = eifilenamezero.Length Then
                        eifilepath = "Root"
                    End If
                    eifolderstring = ""
                    For Each eistring As String In eifilepath.Split("/")
                        ' Ordering prefixes are dropped from each folder, so "01~Reports" is shown
                        ' as "Reports".
                        If eistring.Contains(eiorderingchar) Then
                            Dim eistringarray() As String = eistring.Split(eiorderingchar)
                            eifolderstring = eifolderstring + eistringarray(1) + "/"
                        Else
                            eifolderstring = eifolderstring + eistring + "/"
                        End If
                    Next
                    eifilepath = eifolderstring.TrimEnd("/")
                    eifilepath = eifilepath.Replace(eifilenamezero, "")
                    If eifilepath.Contains("//") Then
                        eifilepath = eifilepath.Replace("/", "\")
                    Else
                        ' The file name is removed and the folders joined as a trail:
                        ' "sales/01~reports/q1.doc" becomes roughly "Sales > Reports" after the
                        ' trims and eicapitalise.
                        eifilepath = eifilepath.Replace("/", " > ")
                    End If
                    eifilepath = eifilepath.TrimEnd(" ")
                    eifilepath = eifilepath.TrimEnd(">")
                    eifilepath = eifilepath.TrimEnd(" ")
                    eifilepath = eicapitalise(eifilepath, " ")
                    eifilepath = eifilepath.Replace("/", " > ")
                End If

                If eifilenamezero.Contains(",") Then
                    ' Names with commas are flagged in the shown text.
                    eifilenamezero = "**FILENAME-ISSUE ( , )**" + eifilenamezero
                End If

                row("FileName") = eifilenamezero
                row("Path") = eifilepath
                ' Bytes become kilobytes with a floor of 1, so a 300-byte file shows as 1.
                row("Size") = row("Size") / 1024
                If row("Size") < 1 Then
                    row("Size") = 1
                End If
                row.AcceptChanges()
            Next
            eieirecord2.AcceptChanges()

            ' Preview mode binds the network-path list when einetloc was set by any row, and the
            ' ordinary list otherwise.
            If Session("gridview") = 0 Then
                eisearchresultslistdiv2.Disabled = False
                eisearchresultslistdiv2.Visible = True
                eisearchresultslistdropdownlabel1.Enabled = True
                eisearchresultslistdropdownlabel1.Visible = True
                eisearchresultslistdropdown1.Enabled = True
                eisearchresultslistdropdown1.Visible = True
                eisearchresultslistdropdownlabel3.Enabled = True
                eisearchresultslistdropdownlabel3.Visible = True
                eisearchresultslistdropdown3.Enabled = True
                eisearchresultslistdropdown3.Visible = True
                eisearchresultslistdropdownlabel4.Enabled = True
                eisearchresultslistdropdownlabel4.Visible = True
                eisearchresultslistdropdown4.Enabled = True
                eisearchresultslistdropdown4.Visible = True
                eisearchresultslistdropdownlabel5.Enabled = True
                eisearchresultslistdropdownlabel5.Visible = True
                eisearchresultslistdropdown5.Enabled = True
                eisearchresultslistdropdown5.Visible = True
                eisearchresultslistdropdownlabel6.Enabled = True
                eisearchresultslistdropdownlabel6.Visible = True
                eisearchresultslistdropdown6.Enabled = True
                eisearchresultslistdropdown6.Visible = True
                eisearchresultslistbutton1.Enabled = True
                eisearchresultslistbutton1.Visible = True
                If einetloc = True Then
                    eisearchresultslist2.Visible = False
                    eisearchresultslist2b.Visible = True
                    eisearchresultslist2b.DataSource = eieirecordview
                    eisearchresultslist2b.DataBind()
                Else
                    eisearchresultslist2.Visible = True
                    eisearchresultslist2b.Visible = False
                    eisearchresultslist2.DataSource = eieirecordview
                    eisearchresultslist2.DataBind()
                End If

            Else
                eisearchresultslistdiv1.Disabled = False
                eisearchresultslistdiv1.Visible = True
                eisearchresultslistdropdownlabel1.Enabled = True
                eisearchresultslistdropdownlabel1.Visible = True
                eisearchresultslistdropdown1.Enabled = True
                eisearchresultslistdropdown1.Visible = True
                eisearchresultslistdropdownlabel3.Enabled = True
                eisearchresultslistdropdownlabel3.Visible = True
                eisearchresultslistdropdown3.Enabled = True
                eisearchresultslistdropdown3.Visible = True
                eisearchresultslistdropdownlabel4.Enabled = True
                eisearchresultslistdropdownlabel4.Visible = True
                eisearchresultslistdropdown4.Enabled = True
                eisearchresultslistdropdown4.Visible = True
                eisearchresultslistdropdownlabel5.Enabled = True
                eisearchresultslistdropdownlabel5.Visible = True
                eisearchresultslistdropdown5.Enabled = True
                eisearchresultslistdropdown5.Visible = True
                eisearchresultslistdropdownlabel6.Enabled = True
                eisearchresultslistdropdownlabel6.Visible = True
                eisearchresultslistdropdown6.Enabled = True
                eisearchresultslistdropdown6.Visible = True
                eisearchresultslistbutton1.Enabled = True
                eisearchresultslistbutton1.Visible = True
                ' The grid's styling and columns are rebuilt on every bind; clearing the columns
                ' first keeps repeated binds from stacking duplicates.
                eisearchresultslist1.GridLines = GridLines.Both

                eisearchresultslist1.Font.Bold = "false"
                eisearchresultslist1.HeaderStyle.CssClass = "eibodyfilelist1header"
                eisearchresultslist1.HeaderStyle.BorderColor = System.Drawing.ColorTranslator.FromHtml("#333")

                ' Colours come from eiskin.ini; an empty value converts to Color.Empty, which
                ' leaves the default background.
                eisearchresultslist1.ItemStyle.BackColor = System.Drawing.ColorTranslator.FromHtml(eifilelistbackcolour1)
                eisearchresultslist1.AlternatingItemStyle.BackColor = System.Drawing.ColorTranslator.FromHtml(eifilelistbackcolour2)
                eisearchresultslist1.SelectedItemStyle.BackColor = System.Drawing.ColorTranslator.FromHtml(eifilelistbackcolour2)
                eisearchresultslist1.EditItemStyle.BackColor = System.Drawing.ColorTranslator.FromHtml("#7C6F57")

                Dim eidgc1 As New HyperLinkColumn
                Dim eidgc2 As New HyperLinkColumn
                Dim eidgc3 As New HyperLinkColumn
                Dim eidgc4 As New BoundColumn
                Dim eidgc5 As New BoundColumn

                eidgc1.ItemStyle.Width = "200"
                eidgc2.ItemStyle.Width = "510"

                eidgc2.ItemStyle.CssClass = "eisearchresultslistdiv2col2"
                eidgc4.ItemStyle.Width = "60"
                eidgc5.ItemStyle.Width = "120"
                eidgc1.ItemStyle.HorizontalAlign = HorizontalAlign.Left
                eidgc1.HeaderText = "Name"
                eidgc1.Target = "_blank"
                eidgc1.DataTextField = "FileName"
                eidgc1.DataNavigateUrlField = "Path2"
                If einetloc = True Then
                    eidgc1.DataNavigateUrlFormatString = "file:///{0}"
                Else
                    eidgc1.Target = "_blank"
                    eidgc1.DataNavigateUrlFormatString = "eidefault.aspx?eiptsi={0}"
                End If


                eidgc2.ItemStyle.HorizontalAlign = HorizontalAlign.Left
                eidgc2.HeaderText = "Path"
                eidgc2.Target = "_EISEARCH"
                eidgc2.DataTextField = "Path"
                eidgc2.DataNavigateUrlField = "Path2"
                If einetloc = True Then
                    eidgc2.DataNavigateUrlFormatString = "eibody.aspx?dispdir=true&eiptsi=file:///{0}"
                Else
                    eidgc2.Target = "_EISEARCH"
                    eidgc2.DataNavigateUrlFormatString = "eidefault.aspx?dispdir=true&eiptsi={0}"
                End If


                eidgc4.ItemStyle.HorizontalAlign = HorizontalAlign.Left
                eidgc4.DataField = "Size"
                eidgc4.HeaderText = "Size (KB)"
                eidgc5.DataField = "Write"
                eidgc5.HeaderText = "Last Updated"

                eisearchresultslist1.AllowSorting = False
                eisearchresultslist1.AutoGenerateColumns = False

                eisearchresultslist1.Columns.Clear()
                eisearchresultslist1.Columns.Add(eidgc1)
                eisearchresultslist1.Columns.Add(eidgc2)
                eisearchresultslist1.Columns.Add(eidgc4)
                eisearchresultslist1.Columns.Add(eidgc5)
                eisearchresultslist1.DataSource = eieirecordview
                eisearchresultslist1.DataBind()

            End If

        End If

    End Sub

    ''' <summary>
    ''' Reads the directory's explicit and inherited ACL rules and returns True only when some Allow
    ''' rule for the process identity or one of its roles grants all bits of Read, or of Write when
    ''' write is True, and no matching Deny rule does. A missing directory returns False.
    ''' </summary>
    Public Function caniaccessdir(Path As String, write As Boolean) As Boolean
        If My.Computer.FileSystem.DirectoryExists(Path) = False Then
            caniaccessdir = False
            Exit Function
        End If

        Dim Directory As System.IO.DirectoryInfo
        Directory = Microsoft.VisualBasic.FileIO.FileSystem.GetDirectoryInfo(Path)
        Dim ObjSecurity As System.Security.AccessControl.DirectorySecurity
        ObjSecurity = Directory.GetAccessControl
        'Get the collection of rules for current directory
        Dim AccessRuleCollection As System.Security.AccessControl.AuthorizationRuleCollection
        AccessRuleCollection = ObjSecurity.GetAccessRules(True, True, GetType(System.Security.Principal.SecurityIdentifier))
        ' The user SID comes from the process token, while role membership is tested through the
        ' thread principal, which must be a WindowsPrincipal for this assignment to succeed.
        Dim CurrentUserIdentity As System.Security.Principal.WindowsIdentity = System.Security.Principal.WindowsIdentity.GetCurrent()
        Dim CurrentUserPrincipal As System.Security.Principal.WindowsPrincipal = System.Threading.Thread.CurrentPrincipal
        Dim Rule As System.Security.AccessControl.FileSystemAccessRule
        'Setup boolean values to see if we are denied
        Dim Denied As Boolean = False
        Dim Allowed As Boolean = False

        'Go through each rule in the AccessRuleCollectiosn
        For I As Integer = 0 To AccessRuleCollection.Count - 1
            Rule = AccessRuleCollection.Item(I)
            'Check to see if the FileSystemAccessRule applies to the Current User or a group the user is in.
            If CurrentUserIdentity.User.Equals(Rule.IdentityReference) Or CurrentUserPrincipal.IsInRole(Rule.IdentityReference) Then
                If Rule.AccessControlType.Equals(System.Security.AccessControl.AccessControlType.Deny) Then
                    If write Then
                        ' All bits of the composite Write or Read right must be present, so a rule
                        ' granting only some of them does not count.
                        If (Rule.FileSystemRights And System.Security.AccessControl.FileSystemRights.Write) = System.Security.AccessControl.FileSystemRights.Write Then Denied = True
                    Else
                        If (Rule.FileSystemRights And System.Security.AccessControl.FileSystemRights.Read) = System.Security.AccessControl.FileSystemRights.Read Then Denied = True
                    End If
                ElseIf Rule.AccessControlType.Equals(System.Security.AccessControl.AccessControlType.Allow) Then
                    If write Then
                        If (Rule.FileSystemRights And System.Security.AccessControl.FileSystemRights.Write) = System.Security.AccessControl.FileSystemRights.Write Then Allowed = True
                    Else
                        If (Rule.FileSystemRights And System.Security.AccessControl.FileSystemRights.Read) = System.Security.AccessControl.FileSystemRights.Read Then Allowed = True
                    End If
                End If
            End If
        Next

        ' A deny overrides any allow, and no matching allow at all also gives False.
        If Allowed = True Then
            If Denied = False Then
                caniaccessdir = True
            Else
                caniaccessdir = False
            End If
        Else
            caniaccessdir = False
        End If
    End Function
    ''' <summary>
    ''' Same ACL evaluation as caniaccessdir, applied to a single file; a missing file returns
    ''' False.
    ''' </summary>
    Public Function caniaccessfile(Path As String, write As Boolean) As Boolean
        If My.Computer.FileSystem.FileExists(Path) = False Then
            caniaccessfile = False
            Exit Function
        End If

        Dim File As System.IO.FileInfo
        File = Microsoft.VisualBasic.FileIO.FileSystem.GetFileInfo(Path)

        'Get the access control of the file
        Dim ObjSecurity As System.Security.AccessControl.FileSecurity
        ObjSecurity = File.GetAccessControl
        'Get the collection of rules for the file
        Dim AccessRuleCollection As System.Security.AccessControl.AuthorizationRuleCollection
        AccessRuleCollection = ObjSecurity.GetAccessRules(True, True, GetType(System.Security.Principal.SecurityIdentifier))
        'Create objects to hold the current user and their roles.
        Dim CurrentUserIdentity As System.Security.Principal.WindowsIdentity = System.Security.Principal.WindowsIdentity.GetCurrent()
        Dim CurrentUserPrincipal As System.Security.Principal.WindowsPrincipal = System.Threading.Thread.CurrentPrincipal
        Dim Rule As System.Security.AccessControl.FileSystemAccessRule
        'Setup boolean values to see if we are denied
        Dim Denied As Boolean = False
        Dim Allowed As Boolean = False

        'Go through each rule in the AccessRuleCollectiosn
        For I As Integer = 0 To AccessRuleCollection.Count - 1
            Rule = AccessRuleCollection.Item(I)
            'Check to see if the FileSystemAccessRule applies to the Current User or a group the user is in.
            If CurrentUserIdentity.User.Equals(Rule.IdentityReference) Or CurrentUserPrincipal.IsInRole(Rule.IdentityReference) Then
                If Rule.AccessControlType.Equals(System.Security.AccessControl.AccessControlType.Deny) Then
                    If write Then
                        If (Rule.FileSystemRights And System.Security.AccessControl.FileSystemRights.Write) = System.Security.AccessControl.FileSystemRights.Write Then Denied = True
                    Else
                        If (Rule.FileSystemRights And System.Security.AccessControl.FileSystemRights.Read) = System.Security.AccessControl.FileSystemRights.Read Then Denied = True
                    End If
                ElseIf Rule.AccessControlType.Equals(System.Security.AccessControl.AccessControlType.Allow) Then
                    If write Then
                        If (Rule.FileSystemRights And System.Security.AccessControl.FileSystemRights.Write) = System.Security.AccessControl.FileSystemRights.Write Then Allowed = True
                    Else
                        If (Rule.FileSystemRights And System.Security.AccessControl.FileSystemRights.Read) = System.Security.AccessControl.FileSystemRights.Read Then Allowed = True
                    End If
                End If
            End If
        Next

        If Allowed = True Then
            If Denied = False Then
                caniaccessfile = True
            Else
                caniaccessfile = False
            End If
        Else
            caniaccessfile = False
        End If
    End Function
    ''' <summary>
    ''' Converts an area path to or from its query-string form. An empty or Nothing path becomes the
    ''' home menu item; "IN" capitalises each %2F-separated segment and decodes the listed escapes,
    ''' and "OUT" capitalises each /-separated segment and encodes them, so "sales/q1 report" goes
    ''' out as "Sales%2FQ1%20report".
    ''' </summary>
    Private Function escapehandle(eiptsiescapehandle As String, escapehandleio As String) As String
        If eiptsiescapehandle = "" Then
            eiptsiescapehandle = eihomemenuitem
        End If
        If eiptsiescapehandle Is Nothing Then
            eiptsiescapehandle = eihomemenuitem
        End If
        If UCase(escapehandleio) = "IN" Then
            eiptsiescapehandle = eicapitalise(eiptsiescapehandle, "%2F")
            eiptsiescapehandle = eiptsiescapehandle.Replace("%26", "&")
            eiptsiescapehandle = eiptsiescapehandle.Replace("%2F", "/")
            eiptsiescapehandle = eiptsiescapehandle.Replace("%5C", "\")
            eiptsiescapehandle = eiptsiescapehandle.Replace("%20", " ")
            ' A doubly encoded space is replaced only after %20, so that replacement leaves it
            ' untouched; it is handled here separately.
            eiptsiescapehandle = eiptsiescapehandle.Replace("%2520", " ")
            eiptsiescapehandle = eiptsiescapehandle.Replace("%7E", "~")
            eiptsiescapehandle = eiptsiescapehandle.TrimEnd("/")
        End If


        If UCase(escapehandleio) = "OUT" Then
            eiptsiescapehandle = eicapitalise(eiptsiescapehandle, "/")
            eiptsiescapehandle = eiptsiescapehandle.TrimEnd("/")
            eiptsiescapehandle = eiptsiescapehandle.Replace("&", "%26")
            eiptsiescapehandle = eiptsiescapehandle.Replace("\", "%5C")
            eiptsiescapehandle = eiptsiescapehandle.Replace("//", "%2F")
            eiptsiescapehandle = eiptsiescapehandle.Replace("/", "%2F")
            eiptsiescapehandle = eiptsiescapehandle.Replace(" ", "%20")
            eiptsiescapehandle = eiptsiescapehandle.Replace("~", "%7E")
            ' Collapses a doubly encoded space in the outgoing text to a single encoding.
            eiptsiescapehandle = eiptsiescapehandle.Replace("%2520", "%20")
        End If

        ' Null characters at either end are removed.
        escapehandle = eiptsiescapehandle.Trim(vbNullChar)
    End Function
    ''' <summary>
    ''' Upper-cases the first character of each piece between separators and rejoins with the
    ''' separator after every piece; only a trailing "/" is trimmed, so with "%2F" the input "a%2Fb"
    ''' gives "A%2FB%2F".
    ''' </summary>
    Public Function eicapitalise(eistring1 As String, splitchar As String) As String
        Dim eistring3 As String = ""
        For Each eistring2 As String In eistring1.Split(New String() {splitchar}, StringSplitOptions.None)
            eistring1 = UCase(Left(eistring2, 1)) & Mid(eistring2, 2)
            eistring3 = eistring3 + eistring1 + splitchar
        Next
        eistring3 = eistring3.TrimEnd("/")
        eicapitalise = eistring3
    End Function
    ''' <summary>
    ''' Keeps the first row for each value in the named column and removes later ones from the table
    ''' itself, returning the same table.
    ''' </summary>
    Public Function RemoveDuplicateRows(dTable As DataTable, colName As String) As DataTable
        Dim hTable As New Hashtable()
        Dim duplicateList As New ArrayList()

        'Add list of all the unique item value to hashtable, which stores combination of key, value pair.
        'And add duplicate item value in arraylist.
        For Each drow As DataRow In dTable.Rows
            If hTable.Contains(drow(colName)) Then
                duplicateList.Add(drow)
            Else
                hTable.Add(drow(colName), String.Empty)
            End If
        Next

        'Removing a list of duplicate items from datatable.
        For Each dRow As DataRow In duplicateList
            dTable.Rows.Remove(dRow)
        Next

        'Datatable which contains unique records will be return as output.
        Return dTable
    End Function
    ''' <summary>
    ''' Loads eiskin.ini and eisettings.ini into sorted key/value arrays, reads the needed settings
    ''' by binary search, derives the virtual and physical paths, then normalises and checks Session
    ''' "eiptsi" against traversal, folder existence and per-user secure areas, redirecting to the
    ''' error or build pages when a check fails.
    ''' </summary>
    Private Sub readsettingsfiles()
        If My.Computer.FileSystem.FileExists(Server.MapPath("eiskin.ini")) = False Then
            ' A missing skin file is created with two harmless lines so the read below always
            ' finds a file.
            System.IO.File.WriteAllText(Server.MapPath("eiskin.ini"), "1and1=2" & vbCrLf & "2and2=4")
        End If
        Dim eisecurearealabel As String
        Dim eiptsilower As String = ""
        Dim d As Integer
        Dim eisettingsarray() As String
        Dim s As Integer

        If My.Computer.FileSystem.FileExists(MapPath(".") + "\eiskin.ini") = True Then
            eisettings = IO.File.ReadAllLines(MapPath(".") + "\eiskin.ini")

            ' BinarySearch needs the keys in sorted order; the key arrays take the order of the
            ' sorted lines, so the lines are sorted before splitting.
            Array.Sort(eisettings)
            If UBound(eisettings) <> -1 Then
                ReDim eisettingvar(UBound(eisettings))
                ReDim eisettingval(UBound(eisettings))

                For s = LBound(eisettings) To UBound(eisettings)
                    eisettingsarray = eisettings(s).Split("=")
                    If eisettings(s).Contains("=") Then
                        eisettingvar(s) = eisettingsarray(0)
                        eisettingval(s) = eisettingsarray(1)
                        ' A value that itself contains "=" is rejoined: "a=b=c" gives key "a" and
                        ' value "b=c".
                        For b As Integer = LBound(eisettingsarray) + 2 To UBound(eisettingsarray)
                            eisettingval(s) = eisettingval(s) + "=" + eisettingsarray(b)
                        Next


                    End If


                Next

            End If

        End If
        ' A missing colour key gives a negative BinarySearch result and an index error, which is
        ' ignored, so the colour stays "".
        On Error Resume Next
        eifilelistbackcolour1 = eisettingval(Array.BinarySearch(eisettingvar, "filelistbackcolour1"))
        eifilelistbackcolour2 = eisettingval(Array.BinarySearch(eisettingvar, "filelistbackcolour2"))
        On Error GoTo 0
        If My.Computer.FileSystem.FileExists(MapPath(".") + "\eisettings.ini") = True Then
            eisettings = IO.File.ReadAllLines(MapPath(".") + "\eisettings.ini")

            Array.Sort(eisettings)
            ReDim eisettingvar(UBound(eisettings))
            ReDim eisettingval(UBound(eisettings))
            ' Lines without "=" raise an index error that is skipped, leaving that key and value
            ' empty.
            On Error Resume Next
            For d = LBound(eisettings) To UBound(eisettings)
                eisettingsarray = eisettings(d).Split("=")

                eisettingvar(d) = eisettingsarray(0)
                eisettingval(d) = eisettingsarray(1)
                For b As Integer = LBound(eisettingsarray) + 2 To UBound(eisettingsarray)
                    eisettingval(d) = eisettingval(d) + "=" + eisettingsarray(b)
                Next

            Next
            On Error GoTo 0
        Else
            ' Without eisettings.ini the site is sent to the build page.
            Response.Redirect("eibuild.aspx?979")
        End If
        ' Skips the redirect at label 10, which is reached only when a required key below is
        ' missing and its lookup throws.
        GoTo 20
10:
        Response.Redirect("xeibuild.aspx?eifullbuild=TRUE")
20:
        On Error GoTo 10
        ' Each of these keys is required; any absent one sends the user to the full build page
        ' through label 10.
        eifilestoincludeinsearchoptions = eisettingval(Array.BinarySearch(eisettingvar, "filestoincludeinsearchoptions")).Split(",")
        eihomemenuitem = eisettingval(Array.BinarySearch(eisettingvar, "homemenuitem"))
        eidefaultrootpath = eisettingval(Array.BinarySearch(eisettingvar, "defaultrootpath"))
        eiorderingchar = eisettingval(Array.BinarySearch(eisettingvar, "orderingchar"))
        eifilestoignore = eisettingval(Array.BinarySearch(eisettingvar, "filestoignore")).Split(",")
        eidirectoriestoignore = eisettingval(Array.BinarySearch(eisettingvar, "directoriestoignore")).Split(",")
        eiresultsperpage = eisettingval(Array.BinarySearch(eisettingvar, "resultsperpage")).Split(",")
        eisecureareasbyloginname = eisettingval(Array.BinarySearch(eisettingvar, "secureareasbyloginname")).Split(",")
        On Error GoTo 0
        ' Strips the last URL segment from the executing path, so "/intranet/eisearch.aspx" gives
        ' "/intranet/".
        eivirtpath = Request.CurrentExecutionFilePath.Remove(Request.CurrentExecutionFilePath.Length - Request.Url.Segments(Request.Url.Segments.Length - 1).Length)
        eirealpath = MapPath(eivirtpath)
        eivirtpathtorootitem = eivirtpath + eidefaultrootpath
        eirealpathtoroot = Server.MapPath(eivirtpathtorootitem)
        eisecurearealabel = "temp"
        ' Taken before the default below, so with no area in the session the secure-area checks
        ' see an empty path.
        eiptsilower = LCase(Session("eiptsi"))
        eimyname = Me.User.Identity.Name.Replace("\", "/")
        If Session("eiptsi") = "" Then
            Session("eiptsi") = eihomemenuitem
        End If
        ' Paths containing "/.", ".." or "./" are refused so the area path cannot climb out of the
        ' root.
        If Session("eiptsi").Contains("/.") Then
            Response.Redirect("eierror.aspx?error=accessdenied&eitp=" + Request.QueryString("eitp") + "&eiptsi=" + Request.QueryString("eiptsi"))
        End If
        If Session("eiptsi").Contains("..") Then
            Response.Redirect("eierror.aspx?error=accessdenied&eitp=" + Request.QueryString("eitp") + "&eiptsi=" + Request.QueryString("eiptsi"))
        End If
        If Session("eiptsi").Contains("./") Then
            Response.Redirect("eierror.aspx?error=accessdenied&eitp=" + Request.QueryString("eitp") + "&eiptsi=" + Request.QueryString("eiptsi"))
        End If

        ' The area must exist as a folder under the configured root.
        If My.Computer.FileSystem.DirectoryExists(MapPath(eivirtpath + eidefaultrootpath + Session("eiptsi"))) = False Then
            Response.Redirect("eierror.aspx?error=accessdenied&eitp=" + Request.QueryString("eitp") + "&eiptsi=" + Request.QueryString("eiptsi"))
        End If
        ' Any error in the secure-area checks jumps to label 40 and skips the rest of them.
        On Error GoTo 40
        Dim eisecureareaprefixlength As Integer
        If eisecureareasbyloginname(0) <> "placeholder" Then
            d = 0
            For Each eisecureareasbyloginitem As String In eisecureareasbyloginname
                ' An area name appearing in the path needs a login name longer than three
                ' characters, and the path must start with area/user/ with that user's folder
                ' existing; any other path under the area is refused.
                If eiptsilower.Contains(LCase(eisecureareasbyloginitem)) Then
                    If eimyname.Length <= 3 Then
                        Response.Redirect("eierror.aspx?error=accessdenied&eitp=" + Request.QueryString("eitp") + "&eiptsi=" + Request.QueryString("eiptsi"))
                    End If
                    If (eiptsilower + "/").StartsWith(LCase(eisecureareasbyloginitem + "/" + eimyname + "/")) Then
                        If My.Computer.FileSystem.DirectoryExists(MapPath(eivirtpath + eidefaultrootpath + "/" + eisecureareasbyloginitem + "/" + eimyname)) = True Then
                            eisecureareaprefixlength = (eisecureareasbyloginitem + "/" + eimyname).Length
                            ' Replaces the area/user prefix by the area alone for display: area
                            ' "private", user "DOM/bob", path "private/DOM/bob/notes" gives prefix
                            ' length 15 and label "private/notes".
                            eisecurearealabel = eisecureareasbyloginitem + Session("eiptsi").Remove(0, eisecureareaprefixlength)
                        Else
                            Response.Redirect("eierror.aspx?error=accessdenied&eitp=" + Request.QueryString("eitp") + "&eiptsi=" + Request.QueryString("eiptsi"))
                        End If
                    ElseIf eiptsilower.StartsWith(LCase(eisecureareasbyloginitem) + "/") Then
                        Response.Redirect("eierror.aspx?error=accessdenied&eitp=" + Request.QueryString("eitp") + "&eiptsi=" + Request.QueryString("eiptsi"))
                    End If
                End If
            Next
        End If
        On Error GoTo 0
40:
        On Error GoTo 0
50:
        On Error GoTo 0
60:
        On Error GoTo 0
        ' Normalises the stored path to forward slashes with no leading slash; doubled slashes are
        ' collapsed in one pass.
        Session("eiptsi") = Session("eiptsi").Replace("\", "/")
        Session("eiptsi") = Session("eiptsi").TrimStart("/")
        Session("eiptsi") = Session("eiptsi").Replace("//", "/")
        If eisecurearealabel <> "temp" Then
            eilabel1 = eisecurearealabel
        Else
            eilabel1 = Session("eiptsi")
        End If
        'THIS BIT OF CODE REMOVES ANY ORDERINGCHAR & ONE STRING FROM EILABEL1
        If eilabel1.Contains(eiorderingchar) Then
            Dim eilabel1x As String = ""
            For Each eilabel1item As String In eilabel1.Split("/")
                If eilabel1item.Contains(eiorderingchar) Then
                    ' Only the text after the first ordering character is kept, so "01~Sales/Q1"
                    ' becomes "Sales/Q1" and any further ordering characters in a segment drop
                    ' what follows them.
                    Dim eilabel1xtemp3() As String = eilabel1item.Split(eiorderingchar)
                    eilabel1x = eilabel1x + eilabel1xtemp3(1) + "/"
                Else
                    eilabel1x = eilabel1x + eilabel1item + "/"
                End If
            Next
            eilabel1 = eilabel1x.TrimEnd("/")
        End If
70:
        On Error GoTo 0

    End Sub
End Class
