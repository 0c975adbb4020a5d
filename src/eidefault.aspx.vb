Imports System.Data.OleDb
Imports System.Threading
Imports System.Security.Principal
Imports System.IO
Imports System.Security.AccessControl
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls


''' <summary>
''' Serves three framed views of an intranet from one page class, chosen by the eitp query value:
''' the outer page with header and top menu, the lower frame that splits side and body widths, and
''' the side folder tree. Page_PreLoad works out the view name and the selected path, may send the
''' request to the build page, and runs the licence and trial checks that set Session flags. It then
''' calls checkthispagename, which runs readsettingsfiles, processsettingsfiles and the view routine
''' in that order; each step reads fields that the step before it filled. Menus and trees are built
''' from the content folder tree by getdirs, getfiles and itemoptions, and caniaccessdir marks
''' folders the Windows user cannot read. The shared fields eifolderlock, eiadditemok and
''' eibookmodeon carry per-item state between these calls.
''' </summary>
Public Class eidefault

    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState


    Dim eiheaderheight As Integer
    Dim eiheaderautosizetologoheight As String
    Dim eisecurearea As String
    Dim eirealpathtoroot As String
    Dim eicatalog1 As String = "IntranetCat"
    Dim OleDbConnection1 As OleDbConnection
    ''' <summary>
    ''' Read once when the page object is built; Page_PreLoad replaces an empty or missing name with
    ''' "Annonymous" so later string operations on it never see Nothing.
    ''' </summary>
    Dim eimyname As String = User.Identity.Name
    Dim eilogofromtop As String
    Dim einotadmin As String = "0"
    Dim eileftframeoff As Boolean
    Dim eibookmodeon As String
    Dim remitemok As Object = ""
    Dim einocontentpagepretext As String
    Dim einocontentpageposttext As String
    Dim eiuncrootpath As String
    Dim eidefaultNamingContext As String
    Dim eiscreenwidth As String = ""
    Dim eisidewidth As String
    Dim eibodywidth As String = ""
    Dim eifilelistcolour As String = ""
    ''' <summary>
    ''' Folder names may carry a sort prefix before this character; the display code keeps only the
    ''' text after it, so "01~News" is shown as "News". The settings file overwrites this default.
    ''' </summary>
    Dim eiorderingchar As String = "~"
    Dim eifilelistheadercolour As String = ""
    Dim eitopmenuforecolour As String
    Dim eitopmenubackcolour As String
    Dim eitopmenuforecolorpopout As String
    Dim eitopmenubackcolorpopout As String
    Dim eitopmenuhoverforecolour As String
    Dim eitopmenuhoverbackcolour As String
    Dim eisidemenuforecolour As String
    Dim eisidemenuhoverforecolour As String
    Dim eisidemenuhoverbackcolour As String
    Dim eisidemenuselectedforecolour As String
    Dim eisidemenuselectedbackcolour As String
    Dim eitopmenubackgroundimageorientation As String
    Dim eiheaderbackgroundimageorientation As String
    Dim eibodybackgroundimageorientation As String
    Dim eisidebackgroundimageorientation As String
    ''' <summary>
    ''' Filled by splitting a comma-separated setting, so an empty setting gives a one-element array
    ''' holding "".
    ''' </summary>
    Dim eiiprangesallowedtoseebackendfoldersicon As String()
    Dim eiiprangesallowedtoseeeditcolumn As String()
    Dim eitimedatebar As String
    Dim eisidemenuexpanddepth As String
    Dim eidontshowsecureitems As String = "0"
    Dim eifolderlock As String = "0"
    Dim eimenuintextforbuilder As String
    Dim eititletext As String
    Dim eisidemenubuttonno As String
    Dim eiactivetabid As String
    ''' <summary>
    ''' Per-item flag set to 1 before each folder or file is tested and cleared by the empty-folder
    ''' and ignore-list checks; the item is added only while it is still 1.
    ''' </summary>
    Dim eiadditemok As Integer = 0
    Dim eibodyfile As String
    Dim eidefaultrootpath As String
    Dim eidirectoriestoignore As String()
    Dim eisecureareasbyloginname As String()
    Dim eiusersandgroupstoapplymodifyaccesstosecureareas As String()
    Dim eierrdesc As String
    Dim eifilestoignore As String()
    Dim eiuploadablefiles As String()
    Dim eiimagetypesforthumbs As String()
    Dim eifullname As String
    Dim eigenericitem As Object
    Dim eigenerictargetframe As String
    Dim eigenerictargeturl As String
    Dim eiheaderurl As String = "eidefault.aspx?eitp=eiheader"
    Dim eihomemenuitem As String
    Dim eilayout As String()
    Dim eilayoutval As String()
    Dim eilayoutvar As String()
    Dim eimenulevels As Integer
    Dim eitopmenutabson As String
    Dim eimenutargetframe As String = "eiiframesf2"
    Dim eimenutargeturl As String = "eidefault.aspx?eitp=eilower"
    Dim eimenufromleft As Integer
    ''' <summary>
    ''' Selected item path relative to the content root, taken from the eiptsi query value and
    ''' defaulting to the home menu item.
    ''' </summary>
    Dim eiptsi As String = ""
    Dim eiquerystr As String
    Dim eirealpath As String
    Dim eiselecteditem As String
    ''' <summary>
    ''' Sorted raw lines of the ini file being parsed; eisettingvar and eisettingval hold the key
    ''' and value of each line at the same index.
    ''' </summary>
    Dim eisettings As String()
    ''' <summary>
    ''' Lookups call Array.BinarySearch on eisettingvar, which gives correct results only because
    ''' the lines were sorted before they were split.
    ''' </summary>
    Dim eisettingval As String()
    Dim eisettingvar As String()
    Dim eisystem As String()
    Dim eisystemval As String()
    Dim eisystemvar As String()
    Dim eisidetargetframe As String = "eilowerbodyframe1"
    Dim eisidetargeturl As String = "eibody.aspx?eitp=eibodyx"
    Dim eisideurl As String = "eidefault.aspx?eitp=eiside"
    Dim eisinglelevelmenutabno As Integer = 0
    Dim eithispage As String
    Dim eiuseemptyfolders As String
    Dim eivirtpath As String
    Dim eiusewebfolders As Integer
    Dim eivirtpathtorootitem As String
    Dim eivirtpathtoselecteditem As String
    Dim eisidemenuonwithbuttons As String
    Dim eisidemenuon As String
    Dim eiheaderoff As String
    Dim eifilelistbackcolour1 As String = ""
    Dim eifilelistbackcolour2 As String = ""
    Dim eiuseiframesforlower As String = ""
    Dim eiframetransparency As String = ""
    Dim eilogoname As String = ""
    Dim eiheadertext As String = ""
    Dim eilicensed As String = ""
    Dim eiuncshare As String = ""
    ''' <summary>
    ''' Set to 1 by readsettingsfiles after it has issued a redirect, because a called Sub cannot
    ''' end its caller; checkthispagename tests it, resets it and jumps past the rest of its work.
    ''' </summary>
    Dim exitsub As Integer = 0

    Protected Sub Page_PreLoad(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.PreLoad

        ' The eitp value names the view, so "eilower" becomes "EILOWER.ASPX"; without it, the last
        ' URL segment is uppercased, so "/site/eidefault.aspx" gives "EIDEFAULT.ASPX".
        If Not Request.QueryString("eitp") = "" Then
            eithispage = UCase(Request.QueryString("eitp")) & ".ASPX"
        Else
            eithispage = UCase(Request.Url.Segments(Request.Url.Segments.Length - 1))
        End If

        If Not Request.QueryString("eiptsi") = "" Then
            eiptsi = Request.QueryString("eiptsi")
        End If


        If eimyname = "" Or eimyname Is Nothing Then
            eimyname = "Annonymous"
        End If




        ' An updatetemp.ini marker asks for a full rebuild. It is deleted before the redirect so
        ' the next request does not rebuild again, and nothing happens unless the process can
        ' write eisettings.ini.
        If My.Computer.FileSystem.FileExists(MapPath("updatetemp.ini")) Then
            If caniaccessfile(MapPath("eisettings.ini"), True) Then
                Try
                    My.Computer.FileSystem.DeleteFile(MapPath("updatetemp.ini"))
                Catch ex As Exception
                End Try
                Response.Redirect("eibuild.aspx?eifullbuild=true&" & 115)
            End If
        Else
            ' A missing stylesheet also triggers a full rebuild, under the same condition that
            ' eisettings.ini is writable.
            If Not My.Computer.FileSystem.FileExists(MapPath("eistyle.css")) Then
                If caniaccessfile(MapPath("eisettings.ini"), True) Then
                    Response.Redirect("eibuild.aspx?eifullbuild=true&" & 115)
                End If

            End If
        End If


        ' Licence checks and page building run only on the first request. Postbacks skip them,
        ' which is why the tree-expansion handler reloads its own settings.
        If Not IsPostBack Then

            ' In every branch the page is still built. An expired trial never reaches the last
            ' checkthispagename call, because eitrialvalid redirects away except for loopback
            ' requests.
            If liccheck() Then
                Session("eitrialstatus") = ""
                checkthispagename()
            Else
                If eitrialvalid() Then
                    Session("eitrial") = True
                    Session("eiportal") = True
                    checkthispagename()
                Else
                    checkthispagename()
                End If
            End If

        End If

    End Sub

    ''' <summary>
    ''' Moves older registry values and a local license.ini into the per-site key named after the
    ''' application folder, and records an install date. It then tests the stored serial against
    ''' validatekey1 for several product codes, each of which sets a group of Session flags. It
    ''' returns True when the eistd flag is set, and redirects to the search page when only eisearch
    ''' is set. Each migration step has its own Try, so one failing step, such as a missing registry
    ''' right, does not stop the others.
    ''' </summary>
    Private Function liccheck() As Boolean


        Try
            ' An install date left under the uninstall key makes the product key's install date
            ' today, not the old value, and the old key is then deleted.
            If My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall\{7A31307A-7A0C-490A-A495-D98CD889E6F4}", "insstdatte", Nothing) <> "" Then
                My.Computer.Registry.SetValue("HKEY_LOCAL_MACHINE\SOFTWARE\EasyIntranet", "insstdatte", Date.Now.Date.ToString)
                My.Computer.Registry.LocalMachine.DeleteSubKey("HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall\{7A31307A-7A0C-490A-A495-D98CD889E6F4}")
            End If
        Catch ex As Exception

        End Try
        Try
            ' Seeds today's date when there is no install date; eitrialvalid counts its 30 days
            ' from this value.
            If My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\EasyIntranet", "insstdatte", Nothing) = "" Then

                My.Computer.Registry.SetValue("HKEY_LOCAL_MACHINE\SOFTWARE\EasyIntranet", "insstdatte", Date.Now.Date.ToString)

            End If
        Catch ex As Exception

        End Try

        Try
            ' Copies a serial found under the older key path to the current per-site path, then
            ' deletes the old key.
            If My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\ObroNix\EasyIntranet\" & My.Computer.FileSystem.GetName(MapPath(".")), "SerialNumber", Nothing) <> "" Then

                My.Computer.Registry.SetValue("HKEY_LOCAL_MACHINE\SOFTWARE\EasyIntranet\" & My.Computer.FileSystem.GetName(MapPath(".")), "SerialNumber", My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\ObroNix\EasyIntranet\" & My.Computer.FileSystem.GetName(MapPath(".")), "SerialNumber", Nothing))
                My.Computer.Registry.LocalMachine.DeleteSubKey("HKEY_LOCAL_MACHINE\SOFTWARE\ObroNix")

            End If
        Catch ex As Exception

        End Try

        ' A license.ini file beside the page becomes the site's SerialNumber value and is then
        ' deleted, so it is imported once.
        Try 'converts local ini to registry
            If My.Computer.FileSystem.FileExists(MapPath("license.ini")) Then
                My.Computer.Registry.SetValue("HKEY_LOCAL_MACHINE\SOFTWARE\EasyIntranet\" & My.Computer.FileSystem.GetName(MapPath(".")), "SerialNumber", My.Computer.FileSystem.ReadAllText(MapPath("license.ini")))
                My.Computer.FileSystem.DeleteFile(MapPath("license.ini"))
            End If
        Catch ex As Exception

        End Try
        Try 'sets version 1.1 license to site without key
            ' With no serial stored, a fixed default serial is written so that validatekey1 always
            ' has a value to compare against.
            If My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\EasyIntranet\" & My.Computer.FileSystem.GetName(MapPath(".")), "SerialNumber", Nothing) = "" Then
                My.Computer.Registry.SetValue("HKEY_LOCAL_MACHINE\SOFTWARE\EasyIntranet\" & My.Computer.FileSystem.GetName(MapPath(".")), "SerialNumber", "EI1.1Q-WERTM-SNBGA-SITE1-XTLL2")
            End If
        Catch ex As Exception
        End Try

        ' Each number selects one product tier, and later tiers set larger groups of flags; 2394
        ' sets all four. Flags are only ever set here, never cleared.
        If validatekey1("", 3526) Then
            Session("eisearch") = True
        End If

        If validatekey1("", 6969) Then
            Session("eistd") = True
        End If

        If validatekey1("", 1345) Then
            Session("eistd") = True
            Session("eiportal") = True
        End If

        If validatekey1("", 4942) Then
            Session("eistd") = True
            Session("eipro") = True
            Session("eisearch") = True
        End If

        If validatekey1("", 2394) Then
            Session("eistd") = True
            Session("eipro") = True
            Session("eiportal") = True
            Session("eisearch") = True
        End If

        ' A Session entry that was never set is Nothing, which compares unequal to True, so the
        ' test fails without an error.
        If Session("eistd") = True Then
            Return True
        Else
            If Session("eisearch") = True Then
                Response.Redirect("eisearch.aspx")
            Else
                Return False
            End If
        End If

    End Function

    ''' <summary>
    ''' Builds the expected serial from the server's local address and varkey, then compares it with
    ''' the SerialNumber stored for this site.
    ''' </summary>
    Private Function validatekey1(seperatekey As String, varkey As Integer) As Boolean

        Dim eikeystring As String
        Dim eikey1 As Long
        Dim eilocal As String
        Dim eiarray As String()
        Dim eiarrayval2 As Integer
        Dim eiarray3 As Char()
        Dim eiarray1 As Char()
        Dim eiarrayval As Char
        Dim eishortkeystring As String
        Dim eiarrayval4 As Integer

        ' Any runtime error, such as an address part that is not numeric or an index outside
        ' seperatekey, jumps to label 10 and returns False.
        On Error GoTo 10
        eikeystring = My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\EasyIntranet\" & My.Computer.FileSystem.GetName(MapPath(".")), "SerialNumber", Nothing)

        If Request.ServerVariables("local_addr") = "203.0.113.10" Then
            Return True
        End If

        eilocal = Request.ServerVariables("local_addr")

        ' IPv6 loopback is mapped to its IPv4 form so the split below gives four numeric parts;
        ' any other IPv6 address fails the arithmetic and ends at the error label.
        If eilocal = "::1" Then
            eilocal = "127.0.0.1"
        End If

        ' Splitting on "." gives the four octets used as weights below.
        eiarray = eilocal.Split(".")

        eikey1 = 456525 + Int(eiarray(0) * 15472 + 256565 + (2565565 + Int(eiarray(2) * 7719)) + 689797 + Int(eiarray(1) * 15472 + (858457 + Int(eiarray(3) * 7719) * 124) * 658) * 953)
        ' The product is turned into its decimal digit string, and each digit becomes one
        ' character of the key.
        eishortkeystring = eikey1 * varkey
        eiarray1 = eishortkeystring.ToCharArray


        ' The key text restarts from a fixed prefix, and one character per digit is then added
        ' after it.
        eishortkeystring = "EI1.1QWERT"

        ' Each digit is an index into seperatekey; from the tenth digit on, the index is moved up
        ' by 9.
        For Each eiarrayval In eiarray1
            eiarrayval4 = eiarrayval4 + 1
            eiarrayval2 = Int(Val(eiarrayval))
            If eiarrayval4 > 9 Then
                eishortkeystring = eishortkeystring & seperatekey(eiarrayval2 + 9)
            Else
                eishortkeystring = eishortkeystring & seperatekey(eiarrayval2)
            End If
        Next

        eiarray3 = eishortkeystring.ToCharArray
        eishortkeystring = ""
        eiarrayval4 = 0
        ' Copies the first 26 characters and adds a dash after positions 5, 10, 15 and 20, giving
        ' groups of 6, 5, 5, 5 and 5 characters. A shorter string fails the index and returns
        ' False.
        Do
            eishortkeystring = eishortkeystring & eiarray3(eiarrayval4)
            If eiarrayval4 = 5 Then
                eishortkeystring = eishortkeystring & "-"
            End If
            If eiarrayval4 = 10 Then
                eishortkeystring = eishortkeystring & "-"
            End If
            If eiarrayval4 = 15 Then
                eishortkeystring = eishortkeystring & "-"
            End If
            If eiarrayval4 = 20 Then
                eishortkeystring = eishortkeystring & "-"
            End If
            eiarrayval4 = eiarrayval4 + 1
        Loop Until eiarrayval4 > 25

        ' The comparison is exact and case-sensitive, with dashes included.
        If eikeystring = eishortkeystring Then
            Return True
        Else
            Return False
        End If
10:
        Return False

    End Function

    ''' <summary>
    ''' Sets Session("eitrialstatus") to the text for the trial banner and returns whether the page
    ''' may go on.
    ''' </summary>
    Private Function eitrialvalid() As Boolean

        Dim eiinstalldte As Date
        Dim eidtenow As Date = Date.Now
        Dim eidte As Date = eidtenow.Date
        eiinstalldte = CDate(My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\EasyIntranet", "insstdatte", Nothing)) 'TRIAL VERSION ADDED
        ' The trial lasts 30 days counted from the stored install date; on day 30 itself the first
        ' branch reports that the trial expires today.
        Dim eidte1 As Date = eiinstalldte.AddDays(30)
        eidtenow = Date.Now

        If eidte1 = eidtenow.Date Then
            Session("eitrialstatus") = "TRIAL EXPIRES TODAY"
            Return True
        End If

        ' DateTime.CompareTo returns 1 only when today is later than the expiry date, so every
        ' earlier day passes and shows the expiry date.
        If Date.Now.Date.CompareTo(eiinstalldte.AddDays(30)) <> 1 Then
            Session("eitrialstatus") = "This trial version expires on:&nbsp;" & eiinstalldte.AddDays(30)
            Return True
        End If

        ' After expiry, loopback requests still return True so the server console can reach the
        ' page; every other address is sent to the licence error page.
        Session("eitrialstatus") = "TRIAL EXPIRED"
        Dim eilocal As String
        eilocal = Request.ServerVariables("local_addr")

        If eilocal = "::1" Then
            eilocal = "127.0.0.1"
        End If
        If eilocal = "127.0.0.1" Then
            Return True
        End If

        Response.Redirect("eierror.aspx?error=nolicense")

    End Function
    ''' <summary>
    ''' Dispatches on eithispage. For each known view it shows that view's container, renames the
    ''' html, body and form IDs for the lower and side views, then loads settings, applies them, and
    ''' builds the view.
    ''' </summary>
    Private Sub checkthispagename()

        If eithispage = "EIDEFAULT.ASPX" Then
            eiheaderdiv1.Visible = True
            eiiframesf2wrap.Visible = True
            readsettingsfiles()
            ' readsettingsfiles has already redirected, so the remaining build steps are skipped.
            If exitsub = 1 Then
                exitsub = 0 '**CANNOT EXIT SUB FROM ANOTHER SUB
                GoTo 10
            End If
            processsettingsfiles()
            If exitsub = 1 Then
                exitsub = 0 '**CANNOT EXIT SUB FROM ANOTHER SUB
                GoTo 10
            End If
            EIDEFAULTASPX()

        ElseIf eithispage = "EILOWER.ASPX" Then
            eilowerdiv1.Visible = True
            ' Renaming the shared markup elements gives each framed view its own client IDs for
            ' styles and scripts.
            eidefaulthtml1.ID = "eilowerhtml1"
            eidefaultbody1.ID = "eilowerbody1"
            eidefaultform1.ID = "eilowerform1"
            readsettingsfiles()
            If exitsub = 1 Then
                exitsub = 0 '**CANNOT EXIT SUB FROM ANOTHER SUB
                GoTo 10
            End If
            processsettingsfiles()
            If exitsub = 1 Then
                exitsub = 0 '**CANNOT EXIT SUB FROM ANOTHER SUB
                GoTo 10
            End If
            EILOWERASPX()

        ElseIf eithispage = "EISIDE.ASPX" Then
            eisidediv1.Visible = True
            eidefaulthtml1.ID = "eisidehtml1"
            eidefaultbody1.ID = "eisidebody1"
            eidefaultform1.ID = "eisideform1"

            readsettingsfiles()

            If exitsub = 1 Then
                exitsub = 0 '**CANNOT EXIT SUB FROM ANOTHER SUB
                GoTo 10
            End If
            processsettingsfiles()
            If exitsub = 1 Then
                exitsub = 0 '**CANNOT EXIT SUB FROM ANOTHER SUB
                GoTo 10
            End If
            EISIDEASPX()

        Else

            ' An unknown view name is sent back to the outer view, and passing True ends the
            ' current response.
            Response.Redirect("eidefault.aspx?eitp=eidefault", True)

        End If

        ' Binds every data-bound expression in the markup once the fields and Session values have
        ' been set.
        Me.Page.DataBind()

10:

    End Sub

    ''' <summary>
    ''' Reads two ini files: the skin file for colours and sizes, then eisettings.ini for paths,
    ''' menus and lists. It also derives the virtual and physical root paths and the selected path,
    ''' and checks that path.
    ''' </summary>
    Private Sub readsettingsfiles()

        ' Under Resume Next, a failure in the skin section, such as a missing key, leaves the
        ' field at its declared default.
        On Error Resume Next

        ' A two-line placeholder skin file is created when none exists, so the parse below has
        ' lines to read.
        If Not My.Computer.FileSystem.FileExists(Server.MapPath("eiskin.ini")) Then
            File.WriteAllText(Server.MapPath("eiskin.ini"), "1and1=2" & vbCrLf & "2and2=4")
        End If

        If My.Computer.FileSystem.FileExists(MapPath(".") & "\eiskin.ini") Then
            eisettings = File.ReadAllLines(MapPath(".") & "\eiskin.ini")
            ' Sorting first lets the lookups below use BinarySearch on the key array.
            Array.Sort(eisettings)

            If UBound(eisettings) <> -1 Then

                ReDim eisettingvar(UBound(eisettings))
                ReDim eisettingval(UBound(eisettings))

                For eiarrayval As Integer = LBound(eisettings) To UBound(eisettings)
                    Dim eiarray4 As String() = (eisettings(eiarrayval).Split("="))
                    'GET VAR SPLIT BEFORE ='S AND GET VAL SPLIT AFTER =
                    If eisettings(eiarrayval).Contains("=") Then
                        eisettingvar(eiarrayval) = eiarray4(0)
                        eisettingval(eiarrayval) = eiarray4(1)
                        'CHECK FOR =s IN SETTING VAL
                        For eiarrayval1 As Integer = LBound(eiarray4) + 2 To UBound(eiarray4)
                            eisettingval(eiarrayval) = eisettingval(eiarrayval) & "=" & eiarray4(eiarrayval1)
                        Next
                    End If
                Next
            End If
        End If

        ' A missing key makes BinarySearch return a negative index; the failed index is skipped by
        ' Resume Next, and the field keeps its old value.
        eiheaderheight = eisettingval(Array.BinarySearch(eisettingvar, "headerheight"))
        eiheaderautosizetologoheight = eisettingval(Array.BinarySearch(eisettingvar, "headerautosizetologoheight"))
        eilogofromtop = eisettingval(Array.BinarySearch(eisettingvar, "logofromtop"))
        eilogoname = eisettingval(Array.BinarySearch(eisettingvar, "logoname"))
        eiheadertext = eisettingval(Array.BinarySearch(eisettingvar, "headertext"))
        eimenufromleft = eisettingval(Array.BinarySearch(eisettingvar, "menufromleft"))
        eiframetransparency = eisettingval(Array.BinarySearch(eisettingvar, "frametransparency"))
        eisidemenuselectedforecolour = eisettingval(Array.BinarySearch(eisettingvar, "sidemenuselectedforecolour"))
        eisidemenuselectedbackcolour = eisettingval(Array.BinarySearch(eisettingvar, "sidemenuselectedbackcolour"))
        eisidemenuhoverforecolour = eisettingval(Array.BinarySearch(eisettingvar, "sidemenuhoverforecolour"))
        eisidemenuhoverbackcolour = eisettingval(Array.BinarySearch(eisettingvar, "sidemenuhoverbackcolour"))
        eisidemenuforecolour = eisettingval(Array.BinarySearch(eisettingvar, "sidemenuforecolour"))
        eitopmenuhoverbackcolour = eisettingval(Array.BinarySearch(eisettingvar, "topmenuhoverbackcolour"))
        eitopmenuhoverforecolour = eisettingval(Array.BinarySearch(eisettingvar, "topmenuhoverforecolour"))
        eitopmenuforecolour = eisettingval(Array.BinarySearch(eisettingvar, "topmenuforecolour"))
        eitopmenuhoverforecolour = eisettingval(Array.BinarySearch(eisettingvar, "topmenuhoverforecolour"))
        eitopmenuhoverbackcolour = eisettingval(Array.BinarySearch(eisettingvar, "topmenuhoverbackcolour"))
        eitopmenuforecolorpopout = eisettingval(Array.BinarySearch(eisettingvar, "topmenuforecolorpopout"))
        eitopmenubackcolorpopout = eisettingval(Array.BinarySearch(eisettingvar, "topmenubackcolorpopout"))
        eiscreenwidth = eisettingval(Array.BinarySearch(eisettingvar, "screenwidth"))
        eisidewidth = eisettingval(Array.BinarySearch(eisettingvar, "sidewidth"))
        eifilelistcolour = eisettingval(Array.BinarySearch(eisettingvar, "filelistcolour"))
        eifilelistheadercolour = eisettingval(Array.BinarySearch(eisettingvar, "filelistheadercolour"))
        eifilelistbackcolour1 = eisettingval(Array.BinarySearch(eisettingvar, "filelistbackcolour1"))
        eifilelistbackcolour2 = eisettingval(Array.BinarySearch(eisettingvar, "filelistbackcolour2"))

        '******************************END SETTINGS FROM SAVED SKIN SETTINGS FILE

        '******************************BEGIN SETTINGS FROM OTHER SETTINGS FILE

        If My.Computer.FileSystem.FileExists(MapPath(".") & "\eisettings.ini") Then
            ' Reuses the same three arrays, so every skin lookup has to happen before this point.
            eisettings = File.ReadAllLines(MapPath(".") & "\eisettings.ini")
            Array.Sort(eisettings)
            ReDim eisettingvar(UBound(eisettings))
            ReDim eisettingval(UBound(eisettings))
            On Error Resume Next

            For eiarrayval As Integer = LBound(eisettings) To UBound(eisettings)
                Dim eiarray4 As String() = (eisettings(eiarrayval).Split("="))
                eisettingvar(eiarrayval) = eiarray4(0)
                eisettingval(eiarrayval) = eiarray4(1)
                'CHECK FOR =s IN SETTING VAL
                For eiarrayval1 As Integer = LBound(eiarray4) + 2 To UBound(eiarray4)
                    eisettingval(eiarrayval) = eisettingval(eiarrayval) & "=" & eiarray4(eiarrayval1)
                Next
            Next
            On Error GoTo 0
        Else
            ' Without eisettings.ini the page cannot build. The redirect does not end the
            ' response, so exitsub tells the caller to stop.
            Response.Redirect("eibuild.aspx?eifullbuild=TRUE&" & 365, False)
            exitsub = 1
            Exit Sub
        End If

        GoTo 20

10:
        Response.Redirect("eibuild.aspx?eifullbuild=TRUE&" & 370)
20:
        On Error GoTo 10
        '*************************END SETTING VARIABLES SECTION

        On Error GoTo 0
        ' Error handling is off from here on, so each key looked up below must exist in
        ' eisettings.ini or an exception leaves the method.
        einocontentpagepretext = eisettingval(Array.BinarySearch(eisettingvar, "nocontentpagepretext"))
        einocontentpageposttext = eisettingval(Array.BinarySearch(eisettingvar, "nocontentpageposttext"))

        eiiprangesallowedtoseeeditcolumn = eisettingval(Array.BinarySearch(eisettingvar, "iprangesallowedtoseeeditcolumn")).Split(",")
        eiiprangesallowedtoseebackendfoldersicon = eisettingval(Array.BinarySearch(eisettingvar, "iprangesallowedtoseebackendfoldersicon")).Split(",")
        eihomemenuitem = eisettingval(Array.BinarySearch(eisettingvar, "homemenuitem"))
        eisidemenuexpanddepth = eisettingval(Array.BinarySearch(eisettingvar, "sidemenuexpanddepth"))
        eititletext = eisettingval(Array.BinarySearch(eisettingvar, "titletext"))
        eitopmenutabson = eisettingval(Array.BinarySearch(eisettingvar, "topmenutabson"))
        eiuploadablefiles = eisettingval(Array.BinarySearch(eisettingvar, "uploadablefiles")).Split(",")
        eiimagetypesforthumbs = eisettingval(Array.BinarySearch(eisettingvar, "imagetypesforthumbs")).Split(",")

        ' Per-user secure areas apply only with the portal flag. Otherwise a one-element
        ' "placeholder" array stands in, and populateobjects tests for it to skip the per-user
        ' step.
        If Session("eiportal") = True Then
            eisecureareasbyloginname = eisettingval(Array.BinarySearch(eisettingvar, "secureareasbyloginname")).Split(",")
        Else
            eisecureareasbyloginname = "placeholder".Split(",")
        End If

        eidontshowsecureitems = eisettingval(Array.BinarySearch(eisettingvar, "dontshowsecureitems"))
        eidefaultrootpath = eisettingval(Array.BinarySearch(eisettingvar, "defaultrootpath"))
        eiorderingchar = eisettingval(Array.BinarySearch(eisettingvar, "orderingchar"))
        eiuseemptyfolders = eisettingval(Array.BinarySearch(eisettingvar, "useemptyfolders"))
        eimenulevels = eisettingval(Array.BinarySearch(eisettingvar, "menulevels"))
        eifilestoignore = eisettingval(Array.BinarySearch(eisettingvar, "filestoignore")).Split(",")
        eidirectoriestoignore = eisettingval(Array.BinarySearch(eisettingvar, "directoriestoignore")).Split(",")
        ' The virtual folder of the running page is the execution path minus its last segment, so
        ' "/intranet/eidefault.aspx" gives "/intranet/".
        eivirtpath = Request.CurrentExecutionFilePath.Remove(Request.CurrentExecutionFilePath.Length - Request.Url.Segments(Request.Url.Segments.Length - 1).Length)
        eirealpath = MapPath(eivirtpath)
        ' The content root is the configured folder under the page's folder, and the selected item
        ' is appended to it below.
        eivirtpathtorootitem = eivirtpath & eidefaultrootpath 'the virtual root path itme
        eirealpathtoroot = Server.MapPath(eivirtpathtorootitem)
        If eiptsi = "" Then
            eiptsi = eihomemenuitem
        End If

        'prevent backslash at beginning
        eiptsi = eiptsi.Replace("\", "/")
        eivirtpathtoselecteditem = eivirtpath & eidefaultrootpath & eiptsi
        ' Paths containing "/.", ".." or "./" are sent to the access-denied page, so the selected
        ' path cannot climb out of the content root. Each redirect ends the response.
        If eiptsi.Contains("/.") Then
            Response.Redirect("eierror.aspx?error=accessdenied&eitp=" & Request.QueryString("eitp") & "&eiptsi=" & Server.UrlEncode(Request.QueryString("eiptsi")))
        End If
        If eiptsi.Contains("..") Then
            Response.Redirect("eierror.aspx?error=accessdenied&eitp=" & Request.QueryString("eitp") & "&eiptsi=" & Server.UrlEncode(Request.QueryString("eiptsi")))
        End If
        If eiptsi.Contains("./") Then
            Response.Redirect("eierror.aspx?error=accessdenied&eitp=" & Request.QueryString("eitp") & "&eiptsi=" & Server.UrlEncode(Request.QueryString("eiptsi")))
        End If

    End Sub

    ''' <summary>
    ''' Makes sure the content root and home folder exist, picks a home folder when the configured
    ''' one is missing, and stores frame transparency flags in Session for the framed views.
    ''' </summary>
    Private Sub processsettingsfiles()

        ' Folders are created only when the process can write the application folder; otherwise
        ' their absence is left for later steps.
        If caniaccessdir(MapPath("."), True) Then

            If Not My.Computer.FileSystem.DirectoryExists(eirealpathtoroot) Then
                My.Computer.FileSystem.CreateDirectory(eirealpathtoroot)
            End If

            If Not My.Computer.FileSystem.DirectoryExists(eirealpathtoroot & eihomemenuitem) Then
                My.Computer.FileSystem.CreateDirectory(eirealpathtoroot & eihomemenuitem)
            End If

        End If

        If eiptsi = "" Then
            eiptsi = eihomemenuitem
        End If

        ' Any value other than "0" builds a UNC root of the form \\address\share\ from the
        ' server's local address.
        If eiuncshare <> "0" Then
            eiuncrootpath = "\\" & Request.ServerVariables("local_addr") & "\" & eiuncshare & "\"
        Else
            eiuncrootpath = "NO_SHARE_EXISTS"
        End If

        'getting themenuitem
        If My.Computer.FileSystem.DirectoryExists(MapPath(eivirtpathtorootitem & eihomemenuitem)) = False Then
            Dim eidefaultmenuitem As Object = My.Computer.FileSystem.GetDirectories(MapPath(eivirtpathtorootitem))
            eihomemenuitem = eidefaultmenuitem(0)
            eihomemenuitem = eihomemenuitem.Split("\")(eihomemenuitem.Split("\").Length - 1)
        End If


        ' The framed pages are separate requests, so the transparency choice is passed to them
        ' through Session.
        If UCase(eiframetransparency) = "1" Then
            eiiframesf2.Attributes.Add("allowTransparency", "true")
            Session("eilowerside1trans") = "true"
            Session("eilowerbody1trans") = "true"
        Else
            Session("eiiframesf2trans") = ""
            Session("eibodyframe1trans") = ""
            Session("eilowerside1trans") = "false"
            Session("eilowerbody1trans") = "false"

        End If
        eititle1.Text = eititletext


    End Sub
    ''' <summary>
    ''' Builds the outer view: header position and content, choice of menu style, the multilevel
    ''' menu's styles and depth, and the list of top-level folders through populateobjects.
    ''' </summary>
    Private Sub EIDEFAULTASPX()

        Dim eipos As Integer

        ' For Mac browsers, tabs are forced on and the frame wrapper is placed below the header.
        ' For example, a header of 80 plus a logo offset of 10 gives 90, and with tabs the
        ' wrapper's top becomes 110px.
        If Request.Browser.Browser.StartsWith("AppleMAC") Then
            eitopmenutabson = "1"
            If UCase(eiheaderautosizetologoheight) = "1" Then
                If My.Computer.FileSystem.FileExists(Server.MapPath(eilogoname)) = True Then
                    Dim eilogoimage As System.Drawing.Image = System.Drawing.Image.FromFile(Server.MapPath(eilogoname))
                    eiheaderheight = eilogoimage.PhysicalDimension.Height.ToString
                    eilogoimage.Dispose()
                End If
            End If

            eiheaderheight = eiheaderheight + eilogofromtop

            If UCase(eitopmenutabson) = "1" Then
                eipos = eiheaderheight + 20
            Else
                eipos = eiheaderheight + 16
            End If
            eiiframesf2wrap.Style("top") = eipos & "px"
        End If

        If UCase(eiheaderoff) = "1" Then
            eiheaderdiv1.Visible = False
        End If

        ' Clears Session values on the first load of the outer view, including the licence flags
        ' set earlier in this request.
        If Not IsPostBack Then
            Session.Abandon()
            Session.Clear()
        End If

        If eiptsi.Contains("//") Then
            'REDIRECT IF NOT DIRECTORY IS JUST PATH TO FILE OR LINK
            If Not Request.QueryString("dispdir") = "" Then

                eiptsi = LCase(eiptsi)
                Dim eibreaker As String = My.Computer.FileSystem.GetName(MapPath(eidefaultrootpath & eiptsi))
                eiptsi = LCase(eiptsi).Replace(LCase(eibreaker), "")
                ' "default_files/" is 14 characters long, so Remove cuts exactly that suffix from
                ' the path.
                If LCase(eiptsi).EndsWith("default_files/") Then
                    eiptsi = eiptsi.Remove(eiptsi.Length - 14, 14)
                End If
                Response.Redirect("eibody.aspx?eiptsi=file:///" & escapehandle(eiptsi.Replace("/", "\"), "OUT"))
            Else
                Response.Redirect("eibody.aspx?eiptsi=file:///" & Request.QueryString("eiptsi").Replace("/", "\"))
            End If
        End If
        If eiptsi.Contains("\\") Then
            'REDIRECT IF NOT DIRECTORY IS JUST PATH TO FILE OR LINK
            If Not Request.QueryString("dispdir") = "" Then


                ' The dispdir text is converted to Boolean here, so "true" passes, "false" skips
                ' the redirect, and other text raises a conversion error.
                If UCase(Request.QueryString("dispdir")) Then
                    eiptsi = LCase(eiptsi)
                    Dim eibreaker As String = My.Computer.FileSystem.GetName(MapPath(eidefaultrootpath & eiptsi))
                    eiptsi = LCase(eiptsi).Replace(LCase(eibreaker), "")
                    If LCase(eiptsi).EndsWith("default_files/") Then
                        eiptsi = eiptsi.Remove(eiptsi.Length - 14, 14)
                    End If
                    Response.Redirect("eibody.aspx?eiptsi=file:///" & escapehandle(eiptsi.Replace("/", "\"), "OUT"))
                End If
            Else
                Response.Redirect("eibody.aspx?eiptsi=file:///" & Request.QueryString("eiptsi").Replace("/", "\"))
            End If
        End If
        'REDIRECT IF NOT DIRECTORY IS JUST PATH TO FILE OR LINK
        If My.Computer.FileSystem.FileExists(MapPath(eidefaultrootpath & escapehandle(eiptsi, "in"))) Then

            If Not Request.QueryString("dispdir") = "" Then
                If UCase(Request.QueryString("dispdir")) Then
                    eiptsi = LCase(eiptsi)
                    Dim eibreaker As String = My.Computer.FileSystem.GetName(MapPath(eidefaultrootpath & eiptsi))
                    eiptsi = eiptsi.Replace(LCase(eibreaker), "")
                    If LCase(eiptsi).EndsWith("default_files/") Then
                        eiptsi = eiptsi.Remove(eiptsi.Length - 14, 14)
                    End If
                    Response.Redirect(LCase("eidefault.aspx?eiptsi=" & escapehandle(eiptsi, "out")))
                End If
            Else
                Response.Redirect(eidefaultrootpath & escapehandle(eiptsi, "in"))
            End If
        End If

        If UCase(eisidemenuon) <> "1" Then
            'display top menutabs with links? if not, next is for popup menu
            If UCase(eisidemenuonwithbuttons) <> "1" Then
                If UCase(eitopmenutabson) = "1" Then
                    'display top menutabs
                    eisinglelevelmenudiv1.Visible = True
                    ' Tab mode shows top-level items only, so the dynamic menu depth is 0; the
                    ' popup menu uses one level fewer than configured because the first level is
                    ' static.
                    eimenulevels = 0
                Else
                    'the next two variables specify menu has depth
                    eimultilevelmenudiv1.Visible = True
                    eimenulevels = eimenulevels - 1
                End If
            Else
                eisidemenunobuttondiv1.Visible = True
            End If
        Else
            'display left menubar
            eisidemenubuttondiv1.Visible = True
        End If

        '*************************START OF HEADER SECTION
        Dim eilink As String
        ' The logo or header text links to the build page only when the current process can write
        ' the settings file.
        If caniaccessfile(MapPath("eisettings.ini"), True) Then
            eilink = "'eibuild.aspx?eifullbuild=true'"
        Else
            eilink = "'eidefault.aspx'"
        End If
        Dim eiserveros As String = Request.ServerVariables("SERVER_SOFTWARE")

        ' Header content is chosen in order: a logo image when the file exists, a blank image when
        ' there is no header text, or else the header text as a link.
        If My.Computer.FileSystem.FileExists(Server.MapPath(eilogoname)) = True Then
            eiheaderdiv1.InnerHtml = eiheaderdiv1.InnerHtml & "<a href=" & eilink & " ><img id='eilogo1' src='" & eilogoname & "' style='border-width:0px;' /></a>" & vbCrLf
        Else
            If eiheadertext = "" Then
                eiheaderdiv1.InnerHtml = eiheaderdiv1.InnerHtml & "<a href=" & eilink & " ><img id='eilogo1' src='images/blank.gif' style='border-width:0px;' /></a>" & vbCrLf
            Else
                eiheaderdiv1.InnerHtml = eiheaderdiv1.InnerHtml & "<a id='eiheadertext' href=" & eilink & " >" & eiheadertext & "</a>" & vbCrLf
            End If
        End If




        '*************************END OF HEADER SECTION

        '*************************START OF MULTILEVEL MENU SECTION

        eimultilevelmenu1.DynamicMenuItemStyle.CssClass = "eimultilevelmenu1a"

        eimultilevelmenu1.DynamicMenuStyle.CssClass = "eimultilevelmenu1b"
        eimultilevelmenu1.StaticMenuStyle.CssClass = "eimultilevelmenu1x"
        eimultilevelmenu1.StaticMenuItemStyle.CssClass = "eimultilevelmenu1x"
        eimultilevelmenu1.MaximumDynamicDisplayLevels = eimenulevels
        eimultilevelmenu1.DynamicMenuItemStyle.Font.Bold = True
        eimultilevelmenu1.DynamicVerticalOffset = "0"
        eimultilevelmenu1.StaticMenuItemStyle.HorizontalPadding = "10"
        eimultilevelmenu1.StaticMenuItemStyle.VerticalPadding = "2"
        eimultilevelmenu1.DynamicMenuItemStyle.HorizontalPadding = "5"
        eimultilevelmenu1.DynamicMenuItemStyle.VerticalPadding = "2"
        ' ColorTranslator.FromHtml accepts names or #RRGGBB; an empty setting gives Color.Empty.
        eimultilevelmenu1.StaticMenuItemStyle.ForeColor = System.Drawing.ColorTranslator.FromHtml(eitopmenuforecolour)
        eimultilevelmenu1.StaticMenuItemStyle.BackColor = System.Drawing.ColorTranslator.FromHtml(eitopmenubackcolour)
        eimultilevelmenu1.DynamicMenuItemStyle.ForeColor = System.Drawing.ColorTranslator.FromHtml(eitopmenuforecolorpopout)
        eimultilevelmenu1.DynamicMenuItemStyle.BackColor = System.Drawing.ColorTranslator.FromHtml(eitopmenubackcolorpopout)
        eimultilevelmenu1.DynamicMenuStyle.BackColor = System.Drawing.ColorTranslator.FromHtml(eitopmenubackcolorpopout)
        eimultilevelmenu1.StaticHoverStyle.ForeColor = System.Drawing.ColorTranslator.FromHtml(eitopmenuhoverforecolour)
        eimultilevelmenu1.StaticHoverStyle.BackColor = System.Drawing.ColorTranslator.FromHtml(eitopmenuhoverbackcolour)
        eimultilevelmenu1.DynamicHoverStyle.ForeColor = System.Drawing.ColorTranslator.FromHtml(eitopmenuhoverforecolour)
        eimultilevelmenu1.DynamicHoverStyle.BackColor = System.Drawing.ColorTranslator.FromHtml(eitopmenuhoverbackcolour)
        eimultilevelmenu1.SkipLinkText = ""
        eigenerictargetframe = eimenutargetframe
        eigenerictargeturl = eimenutargeturl
        ' The lower frame's address is stored in Session for the markup to read, carrying the
        ' escaped selected path.
        Session("eiiframesf2") = eimenutargeturl & "&eiptsi=" & escapehandle(eiptsi, "OUT")
        ' Resets the selected path to the content root so that populateobjects lists the top-level
        ' folders.
        eivirtpathtoselecteditem = eivirtpath & eidefaultrootpath
        'create singlelevel menu
        eisinglelevelmenudiv1.InnerHtml = "<ul>" & vbCrLf
        populateobjects()
        eisinglelevelmenudiv1.InnerHtml = eisinglelevelmenudiv1.InnerHtml & "</ul>" & vbCrLf

        '*************************END OF MULTILEVEL MENU SECTION
    End Sub
    Public Sub processbitmap()
    End Sub
    ''' <summary>
    ''' Builds the lower view: reads the selected folder's layout file, then splits the screen width
    ''' between the side frame and the body frame, and stores both frame addresses in Session.
    ''' </summary>
    Private Sub EILOWERASPX()

        eigenerictargetframe = eisidetargetframe
        eigenerictargeturl = eisidetargeturl

        checklayoutfiles(MapPath(eivirtpathtoselecteditem))


        ' UCase of a Boolean gives "TRUE" or "FALSE". In percent mode a pixel side width becomes
        ' 20%, and the body takes the rest: screen "100%" with side "20%" gives body "80%".
        If UCase(eiscreenwidth.Contains("%")) = "TRUE" Then
            'if side width is non percentage value change it to percent
            If UCase(eisidewidth.Contains("PX")) = "TRUE" Then
                eisidewidth = "20" & "%"
            End If
            Dim eiarray As String() = eiscreenwidth.Split("%")
            Dim eiarray1 As String() = eisidewidth.Split("%")
            eiscreenwidth = eiarray(0)
            eisidewidth = eiarray1(0)
            eibodywidth = (100 - eisidewidth)
            eiscreenwidth = eiscreenwidth & "%"
            eisidewidth = eisidewidth & "%"
            eibodywidth = eibodywidth & "%"
        Else
            'if side width is percentage value change it to px
            If UCase(eisidewidth.Contains("%")) = "TRUE" Then
                eisidewidth = "200" & "px"
            End If
            ' A String passed to Split converts to its first character, "p", so "1000px" splits
            ' into "1000" and "x"; a 1000px screen with a 200px side gives an 800px body.
            Dim eiarray As String() = eiscreenwidth.Split("px")
            Dim eiarray1 As String() = eisidewidth.Split("px")
            eiscreenwidth = eiarray(0)
            eisidewidth = eiarray1(0)
            eibodywidth = eiscreenwidth - eisidewidth
            eiscreenwidth = eiscreenwidth & "px"
            eisidewidth = eisidewidth & "px"
            eibodywidth = eibodywidth & "px"
        End If

        ' With the left frame off, the body gets the full width, and no side frame address is
        ' stored.
        If eileftframeoff = True Then
            eibodywidth = "100%"
            eisidewidth = "0%"
            Session("eilowerbodyframe1") = eisidetargeturl & "&eiptsi=" & escapehandle(eiptsi, "OUT") & "&leftoff=true"
        Else
            Session("eilowersideframe1") = eisideurl & "&eiptsi=" & escapehandle(eiptsi, "OUT")
            Session("eilowerbodyframe1") = eisidetargeturl & "&eiptsi=" & escapehandle(eiptsi, "OUT")
        End If
        eilowersideframe1.Style("width") = eisidewidth
        eilowerbodyframe1.Style("width") = eibodywidth
        eilowerbodyframe1.Style("left") = eisidewidth


    End Sub
    ''' <summary>
    ''' Builds the side view: the date line, a caption naming the selected folder with sort prefixes
    ''' and the user stub removed, tree colours, and the first level of folders under a ROOT node
    ''' that is never shown.
    ''' </summary>
    Private Sub EISIDEASPX()

        eitimedate2.InnerHtml = Date.Now.ToLongDateString & " " & Date.Now.ToShortTimeString
        eitimedate2.DataBind()
        ' Replace is case-sensitive, so the user name is removed only where it appears in upper
        ' case.
        eisidelabel1.Text = eiptsi.TrimEnd("\").Replace(UCase(eimyname), "")
        eisidelabel1.NavigateUrl = eisidetargeturl & "&eiptsi=" & escapehandle(eiptsi, "OUT")
        eisidelabel1.Target = eisidetargetframe

        ' Strips sort prefixes from each segment, so "01~News/02~Sport" becomes "News/Sport/", and
        ' the trailing slash is trimmed next.
        If eisidelabel1.Text.Contains(eiorderingchar) Then
            Dim eireconstructedstring As String = ""
            For Each eiarrayval As String In eisidelabel1.Text.Split("/")
                If eiarrayval.Contains(eiorderingchar) Then
                    Dim eiarray1 = eiarrayval.Split(eiorderingchar)
                    eireconstructedstring = eireconstructedstring & eiarray1(1) & "/"
                Else
                    eireconstructedstring = eireconstructedstring & eiarrayval & "/"
                End If
            Next
            eisidelabel1.Text = eireconstructedstring
        End If
        eisidelabel1.Text = eisidelabel1.Text.TrimEnd("/")

        ' When the path contains the user name, the caption is cut off where the name begins.
        If UCase(eisidelabel1.Text).IndexOf(UCase(eimyname).Replace("\", "/")) > 0 Then 'cuts the stub off where the username begins
            eisidelabel1.Text = eisidelabel1.Text.Remove(UCase(eisidelabel1.Text).IndexOf(UCase(eimyname).Replace("\", "/"))).Trim("/")
        End If

        eisidetreeview1.ForeColor = System.Drawing.ColorTranslator.FromHtml(eisidemenuforecolour)
        eisidetreeview1.SelectedNodeStyle.HorizontalPadding = "4"
        eisidetreeview1.SelectedNodeStyle.BackColor = System.Drawing.ColorTranslator.FromHtml(eisidemenuselectedbackcolour)
        eisidetreeview1.SelectedNodeStyle.ForeColor = System.Drawing.ColorTranslator.FromHtml(eisidemenuselectedforecolour)
        eisidetreeview1.HoverNodeStyle.ForeColor = System.Drawing.ColorTranslator.FromHtml(eisidemenuhoverforecolour)
        eisidetreeview1.HoverNodeStyle.BackColor = System.Drawing.ColorTranslator.FromHtml(eisidemenuhoverbackcolour)
        eisidetreeview1.SkipLinkText = ""
        eisidetreeview1.ExpandDepth = eisidemenuexpanddepth

        eigenerictargetframe = eisidetargetframe
        eigenerictargeturl = eisidetargeturl

        ' populatetreeview1 adds the children of a node whose text is "ROOT" straight to the
        ' tree's top level, so this node never appears.
        Dim eiroot As New TreeNode
        eiroot.Text = "ROOT"
        populatetreeview1(eiroot)

    End Sub

    ''' <summary>
    ''' Reads the selected folder's eilayout.ini into sorted key and value arrays, then sets book
    ''' mode and left-frame-off from the keys bookmodeon and leftframeoff.
    ''' </summary>
    Private Sub checklayoutfiles(ByVal eilayoutdir As String)
        On Error Resume Next
        eilayout = File.ReadAllLines(eilayoutdir & "\" & "eilayout.ini")

        ' An empty layout file is replaced with a placeholder line when it is writable. A missing
        ' file fails to read, and Resume Next skips past the error.
        If eilayout.GetLength(0) < 1 Then
            If caniaccessfile(MapPath(eivirtpathtoselecteditem) & "\" & "eilayout.ini", True) Then
                My.Computer.FileSystem.WriteAllText(MapPath(eivirtpathtoselecteditem) & "\" & "eilayout.ini", "1and1=2", False)
                eilayout = File.ReadAllLines(eilayoutdir & "\" & "eilayout.ini")
            End If
        End If

        Array.Sort(eilayout)
        ReDim eilayoutvar(UBound(eilayout))
        ReDim eilayoutval(UBound(eilayout))

        Dim eiarray4 As String()

        For eiarrayval As Integer = LBound(eilayout) To UBound(eilayout)
            On Error Resume Next
            eiarray4 = (eilayout(eiarrayval).Split("="))
            eilayoutvar(eiarrayval) = eiarray4(0)
            eilayoutval(eiarrayval) = eiarray4(1)

            For eiarrayval1 As Integer = LBound(eiarray4) + 2 To UBound(eiarray4)
                eilayoutval(eiarrayval) = eilayoutval(eiarrayval) & "=" & eiarray4(eiarrayval1)
            Next
        Next
        If Not eilayoutval(Array.BinarySearch(eilayoutvar, "bookmodeon")) Is Nothing Then
            eibookmodeon = eilayoutval(Array.BinarySearch(eilayoutvar, "bookmodeon"))
        End If

        If Not eilayoutval(Array.BinarySearch(eilayoutvar, "leftframeoff")) Is Nothing Then
            ' CBool accepts "1", "0", "True" or "False" here; other text raises an error that
            ' Resume Next skips.
            eileftframeoff = CBool(eilayoutval(Array.BinarySearch(eilayoutvar, "leftframeoff")))
        End If
    End Sub

    ''' <summary>
    ''' Uppercases the first character of each segment and joins the segments back with splitchar.
    ''' "news/sport" with "/" gives "News/Sport". With "%2F", "a%2Fb" gives "A%2FB%2F", because
    ''' TrimEnd removes only "/" characters.
    ''' </summary>
    Public Function eicapitalise(ByVal eistring1 As String, ByVal splitchar As String) As String

        Dim eireconstructedstring As String = ""

        For Each eiarrayval As String In eistring1.Split(New String() {splitchar}, StringSplitOptions.None)
            eistring1 = UCase(Left(eiarrayval, 1)) & Mid(eiarrayval, 2)
            eireconstructedstring = eireconstructedstring & eistring1 & splitchar
        Next

        eireconstructedstring = eireconstructedstring.TrimEnd("/")
        Return eireconstructedstring

    End Function
    ''' <summary>
    ''' Converts a selected path between its query-string form ("OUT") and its file-system form
    ''' ("IN"). An empty or Nothing input stands for the home menu item.
    ''' </summary>
    Private Function escapehandle(ByVal eiptsiescapehandle As String, ByVal escapehandleio As String) As String

        ' In VB, comparing Nothing with "" is True, so this test already covers the Nothing case
        ' below.
        If eiptsiescapehandle = "" Then
            eiptsiescapehandle = eihomemenuitem
        End If
        If eiptsiescapehandle Is Nothing Then
            eiptsiescapehandle = eihomemenuitem
        End If
        If UCase(escapehandleio) = "IN" Then
            'here tp is out;ptsi is in
            eiptsiescapehandle = eicapitalise(eiptsiescapehandle, "%2F")
            eiptsiescapehandle = eiptsiescapehandle.Replace("%26", "&")
            eiptsiescapehandle = eiptsiescapehandle.Replace("%2F", "/")
            eiptsiescapehandle = eiptsiescapehandle.Replace("%5C", "\")
            eiptsiescapehandle = eiptsiescapehandle.Replace("%20", " ")
            eiptsiescapehandle = eiptsiescapehandle.Replace("%2520", " ")
            eiptsiescapehandle = eiptsiescapehandle.Replace("%7E", "~")
            ' "%60" is mapped back to an apostrophe, matching how OUT encodes it.
            eiptsiescapehandle = eiptsiescapehandle.Replace("%60", "'")
            eiptsiescapehandle = eiptsiescapehandle.TrimEnd("/")

        End If

        If UCase(escapehandleio) = "OUT" Then
            'here out is ptsi
            eiptsiescapehandle = eicapitalise(eiptsiescapehandle, "/")
            eiptsiescapehandle = eiptsiescapehandle.TrimEnd("/")
            eiptsiescapehandle = eiptsiescapehandle.Replace("&", "%26")
            eiptsiescapehandle = eiptsiescapehandle.Replace("\", "%5C")
            eiptsiescapehandle = eiptsiescapehandle.Replace("//", "%2F")
            eiptsiescapehandle = eiptsiescapehandle.Replace("/", "%2F")
            eiptsiescapehandle = eiptsiescapehandle.Replace(" ", "%20")
            eiptsiescapehandle = eiptsiescapehandle.Replace("~", "%7E")
            eiptsiescapehandle = eiptsiescapehandle.Replace("'", "%60")
            ' Collapses double-encoded spaces back into a single "%20".
            eiptsiescapehandle = eiptsiescapehandle.Replace("%2520", "%20")

        End If
        eiptsiescapehandle = eiptsiescapehandle.Trim(vbNullChar)
        Return eiptsiescapehandle

    End Function
    ''' <summary>
    ''' Sets one menu item's or tree node's link, target, value and display text from its folder and
    ''' an optional file name. Folders link to the current target page with eiptsi; files link
    ''' straight to the file under the root.
    ''' </summary>
    Private Sub itemoptions(ByVal contents As DirectoryInfo, ByVal item1 As Object, ByVal filename As String)


        ' Removes the physical root path from the folder path, so the root "C:\site\content" and
        ' the folder "C:\site\content\News" leave "\News".
        eifullname = contents.FullName.Remove(0, MapPath(eivirtpathtorootitem).Length) 'give full name of directory

        If eifullname.StartsWith("/") Then
            eifullname = eifullname.Remove(0, 1)
        End If

        'add file to link
        If Not filename = "" Then
            If Not eifullname = "" Then
                filename = "/" & filename
            End If
            ' A file links directly to its path under the root, escaped for a URL.
            item1.NavigateUrl = eidefaultrootpath & escapehandle(eifullname & filename, "OUT")
        End If

        eiquerystr = eigenerictargeturl & "&eiptsi=" & escapehandle(eifullname, "OUT")
        item1.target = eigenerictargetframe
        ' Value keeps the raw folder name, sort prefix included, because TreeNode.ValuePath is
        ' built from Values and used to rebuild the path when a node expands.
        item1.Value = item1.Text

        ' Display text drops any sort prefix from each segment, in the same way as the side
        ' caption.
        If item1.text.Contains(eiorderingchar) Then
            Dim eireconstructedstring As String = ""
            For Each eiarrayval As String In item1.text.Split("/")
                If eiarrayval.Contains(eiorderingchar) Then
                    Dim eiarray1 = eiarrayval.Split(eiorderingchar)
                    eireconstructedstring = eireconstructedstring & eiarray1(1) & "/"
                Else
                    eireconstructedstring = eireconstructedstring & eiarrayval & "/"
                End If
            Next
            item1.text = eireconstructedstring.TrimEnd("/")
        End If

        If filename = "" Then
            item1.NavigateUrl = eiquerystr
        End If


        ' A folder the user cannot read links to the access-denied page, with the request's own
        ' eitp and eiptsi.
        If caniaccessdir(contents.FullName, False) = False Then
            item1.NavigateUrl = "eierror.aspx?error=accessdenied&eitp=" & Request.QueryString("eitp") & "&eiptsi=" & Request.QueryString("eiptsi")
        End If

    End Sub
    ''' <summary>
    ''' Checks whether the current Windows identity, or a role it belongs to, holds read or write
    ''' rights on a folder. It returns True only when a matching Allow rule grants every bit of the
    ''' requested right and no matching Deny rule covers it; a missing folder or any exception gives
    ''' False.
    ''' </summary>
    Public Function caniaccessdir(ByVal Path As String, ByVal write As Boolean) As Boolean

        Try
            Dim accessRules As AuthorizationRuleCollection
            Dim allowed As Boolean
            Dim denied As Boolean
            Dim rule As FileSystemAccessRule

            If Not My.Computer.FileSystem.DirectoryExists(Path) Then
                Return False
            End If

            Dim dirInfo As DirectoryInfo = FileIO.FileSystem.GetDirectoryInfo(Path)

            'Get the current operating system user
            '----------------------------------------------------------
            'I want info on the user currently logged on whose identity my thread impersonates 
            Dim CurrentSecurityOSindentity As WindowsIdentity = WindowsIdentity.GetCurrent()
            'and now I want to find out which roles my user belongs to
            Dim CurrentSecurityuserPrinciple As WindowsPrincipal
            ' The cast fails when the thread principal is not a WindowsPrincipal, and the catch
            ' turns that into False.
            CurrentSecurityuserPrinciple = CType(Thread.CurrentPrincipal, WindowsPrincipal)


            'are there any special ACLs involving our user in question
            '-----------------------------------------------------------
            'dirInfo.GetAccessControl.GetAccessRules returns a collection of AccessRule objects
            'each AccessRule object has a property called IdentityReference which points to a user or a group
            accessRules = dirInfo.GetAccessControl.GetAccessRules( _
                True, _
                True, _
                Type.GetType( _
                "System.Security.Principal.SecurityIdentifier", True))

            denied = False
            allowed = False


            'now lets loop through the accessRules collection and test our Windows user and his roles with each list item
            For r As Integer = 0 To accessRules.Count - 1

                'convert the array list item to a FileSystemAccessRule so that we can read its perms
                rule = CType(accessRules.Item(r), FileSystemAccessRule)

                'FileSystemAccessRule is of AccessControlType Allow (allowed) or Deny (deny)
                If CurrentSecurityOSindentity.User.Equals(rule.IdentityReference) Or CurrentSecurityuserPrinciple.IsInRole(rule.IdentityReference) Then


                    If rule.AccessControlType.Equals(AccessControlType.Deny) Then
                        'if it's a denial and we are interested, set denied to true
                        If (write) Then
                            ' The masked value must equal the whole Write flag, so a rule granting
                            ' only part of those bits does not count.
                            If ((rule.FileSystemRights And FileSystemRights.Write) = FileSystemRights.Write) Then
                                denied = True
                            End If
                        Else
                            If ((rule.FileSystemRights And FileSystemRights.Read) = FileSystemRights.Read) Then
                                denied = True
                            End If
                        End If


                        'if it's an allow with the requested rights, set allowed to true
                    ElseIf rule.AccessControlType.Equals(AccessControlType.Allow) Then

                        If (write) Then
                            If ((rule.FileSystemRights And FileSystemRights.Write) = FileSystemRights.Write) Then
                                allowed = True
                            End If
                        Else
                            If ((rule.FileSystemRights And FileSystemRights.Read) = FileSystemRights.Read) Then
                                allowed = True
                            End If
                        End If


                    End If
                End If
            Next

            If allowed = True And denied = False Then
                'This is the decision lets return true so that caller funtion will allow the user access
                Return True

            Else
                'lets return false since no specific allows for our user was found or there was a deny
                Return False
            End If

        Catch ex As Exception
            'nothing has been written, and nothing changed from the file system's perspective.
        End Try
        Return False
    End Function
    ''' <summary>
    ''' Applies the same Allow and Deny rules as caniaccessdir to a single file's access list; a
    ''' missing file or any exception gives False.
    ''' </summary>
    Public Function caniaccessfile(ByVal Path As String, ByVal write As Boolean) As Boolean

        Try
            Dim accessRules As AuthorizationRuleCollection
            Dim allowed As Boolean
            Dim denied As Boolean
            Dim rule As FileSystemAccessRule

            If Not My.Computer.FileSystem.FileExists(Path) Then
                Return False
            End If

            Dim fileInfo As FileInfo = FileIO.FileSystem.GetFileInfo(Path)

            'Get the current operating system user
            '----------------------------------------------------------
            'I want info on the user currently logged on whose identity my thread impersonates 
            Dim CurrentSecurityOSindentity As WindowsIdentity = WindowsIdentity.GetCurrent()
            'and now I want to find out which roles my user belongs to
            Dim CurrentSecurityuserPrinciple As WindowsPrincipal
            CurrentSecurityuserPrinciple = CType(Thread.CurrentPrincipal, WindowsPrincipal)


            'are there any special ACLs involving our user in question
            '-----------------------------------------------------------
            'fileInfo.GetAccessControl.GetAccessRules returns a collection of AccessRule objects
            'each AccessRule object has a property called IdentityReference which points to a user or a group
            accessRules = fileInfo.GetAccessControl.GetAccessRules( _
                True, _
                True, _
                Type.GetType( _
                "System.Security.Principal.SecurityIdentifier", True))

            denied = False
            allowed = False


            'now lets loop through the accessRules collection and test our Windows user and his roles with each list item
            For r As Integer = 0 To accessRules.Count - 1

                'convert the array list item to a FileSystemAccessRule so that we can read its perms
                rule = CType(accessRules.Item(r), FileSystemAccessRule)

                'FileSystemAccessRule is of AccessControlType Allow (allowed) or Deny (deny)
                If CurrentSecurityOSindentity.User.Equals(rule.IdentityReference) Or CurrentSecurityuserPrinciple.IsInRole(rule.IdentityReference) Then


                    If rule.AccessControlType.Equals(AccessControlType.Deny) Then
                        'if it's a denial and we are interested, set denied to true
                        If (write) Then
                            If ((rule.FileSystemRights And FileSystemRights.Write) = FileSystemRights.Write) Then
                                denied = True
                            End If
                        Else
                            If ((rule.FileSystemRights And FileSystemRights.Read) = FileSystemRights.Read) Then
                                denied = True
                            End If
                        End If


                        'if it's an allow with the requested rights, set allowed to true
                    ElseIf rule.AccessControlType.Equals(AccessControlType.Allow) Then
                        If (write) Then
                            If ((rule.FileSystemRights And FileSystemRights.Write) = FileSystemRights.Write) Then
                                allowed = True
                            End If
                        Else
                            If ((rule.FileSystemRights And FileSystemRights.Read) = FileSystemRights.Read) Then
                                allowed = True
                            End If
                        End If


                    End If
                End If
            Next
            If allowed = True And denied = False Then
                'This is the decision lets return true so that caller funtion will allow the user access
                Return True

            Else
                'lets return false since no specific allows for our user was found or there was a deny
                Return False
            End If

        Catch ex As Exception
            'nothing has been written, and nothing changed from the file system's perspective.
        End Try
        Return False
    End Function
    ''' <summary>
    ''' Runs on postback when an on-demand tree node expands. Page building is skipped on postbacks,
    ''' so the settings and paths needed by populatetreeview1 are reloaded here before the node's
    ''' children are added.
    ''' </summary>
    Protected Sub eisidetreeview1_TreeNodePopulate(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.TreeNodeEventArgs) Handles eisidetreeview1.TreeNodePopulate

        ' ValuePath joins the raw folder names from the top node down with "/", so "Home" plus
        ' "Projects/Alpha" selects "Home/Projects/Alpha".
        eiptsi = eiptsi & "/" & e.Node.ValuePath

        eisettings = File.ReadAllLines(MapPath(".") & "\eisettings.ini")
        Array.Sort(eisettings)
        ReDim eisettingvar(UBound(eisettings))
        ReDim eisettingval(UBound(eisettings))
        On Error Resume Next

        For eiarrayval As Integer = LBound(eisettings) To UBound(eisettings)
            Dim eiarray4 As String() = (eisettings(eiarrayval).Split("="))
            eisettingvar(eiarrayval) = eiarray4(0)
            eisettingval(eiarrayval) = eiarray4(1)
            'CHECK FOR =s IN SETTING VAL
            For eiarrayval1 As Integer = LBound(eiarray4) + 2 To UBound(eiarray4)
                eisettingval(eiarrayval) = eisettingval(eiarrayval) & "=" & eiarray4(eiarrayval1)
            Next
        Next

        eidefaultrootpath = eisettingval(Array.BinarySearch(eisettingvar, "defaultrootpath"))
        eiorderingchar = eisettingval(Array.BinarySearch(eisettingvar, "orderingchar"))
        eiuseemptyfolders = eisettingval(Array.BinarySearch(eisettingvar, "useemptyfolders"))
        eimenulevels = eisettingval(Array.BinarySearch(eisettingvar, "menulevels"))
        eifilestoignore = eisettingval(Array.BinarySearch(eisettingvar, "filestoignore")).Split(",")
        eidirectoriestoignore = eisettingval(Array.BinarySearch(eisettingvar, "directoriestoignore")).Split(",")
        eigenerictargetframe = eisidetargetframe
        eigenerictargeturl = eisidetargeturl
        eivirtpath = Request.CurrentExecutionFilePath.Remove(Request.CurrentExecutionFilePath.Length - Request.Url.Segments(Request.Url.Segments.Length - 1).Length)
        eirealpath = MapPath(eivirtpath)
        eivirtpathtorootitem = eivirtpath & eidefaultrootpath 'the virtual root path itme
        eirealpathtoroot = Server.MapPath(eivirtpathtorootitem)

        If eiptsi = "" Then
            eiptsi = eihomemenuitem
        End If

        'prevent backslash at beginning
        eiptsi = eiptsi.Replace("\", "/")
        eivirtpathtoselecteditem = eivirtpath & eidefaultrootpath & eiptsi

        populatetreeview1(e.Node)

    End Sub
    ''' <summary>
    ''' Adds one node per subfolder of the selected item to node1, or to the tree's top level when
    ''' node1 is the ROOT sentinel. Folders that have subfolders load their children on demand.
    ''' </summary>
    Private Sub populatetreeview1(ByVal node1 As TreeNode)
        On Error Resume Next
        Dim contents As New DirectoryInfo(MapPath(eivirtpathtoselecteditem))
        Dim contents1 As DirectoryInfo

        For Each contents1 In contents.GetDirectories()
            Dim treeNode1 As New TreeNode(contents1.Name) 'open new treenode to add to treeview


            If caniaccessdir(contents1.FullName, False) = False Then
                eifolderlock = "1"
            Else
                eifolderlock = "0"
            End If

            itemoptions(contents1, treeNode1, Nothing)

            treeNode1.PopulateOnDemand = False
            eiadditemok = 1

            If contents1.GetDirectories.Length = 0 Then
                ' Childless folders without files are dropped when useemptyfolders is "0".
                If UCase(eiuseemptyfolders) = "0" And contents1.GetFiles.Length = 0 Then
                    eiadditemok = 0
                End If
            Else
                treeNode1.PopulateOnDemand = True
            End If
            Dim eiarrayval1 As String
            ' Splitting an empty setting gives one empty element, so a first element of "" means
            ' there is no ignore list.
            If Not eidirectoriestoignore(0) = "" Then
                For Each eiarrayval1 In eidirectoriestoignore
                    If UCase(contents1.Name) = UCase(eiarrayval1) Then
                        eiadditemok = 0
                    End If
                Next
            End If

            If eiadditemok = 1 Then

                ' Locked folders appear with a padlock and an access-denied link while
                ' dontshowsecureitems is "0"; otherwise they are left out.
                If eifolderlock = "1" Then
                    If eidontshowsecureitems = "0" Then
                        treeNode1.NavigateUrl = "eierror.aspx?error=accessdenied&" & Request.QueryString.ToString
                        treeNode1.ImageUrl = "images/padlock.gif"
                        If node1.Text = "ROOT" Then
                            eisidetreeview1.Nodes.Add(treeNode1)
                        Else
                            node1.ChildNodes.Add(treeNode1)
                        End If

                    Else
                        'DO NOTHING LEAVE UNEXPANDED
                    End If
                Else
                    If node1.Text = "ROOT" Then
                        eisidetreeview1.Nodes.Add(treeNode1)
                    Else
                        node1.ChildNodes.Add(treeNode1)
                    End If
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' Lists the top-level folders. On the outer view each one becomes a menu item with its subtree
    ''' from getdirs plus tab HTML when tabs are on; on other views each becomes an expandable tree
    ''' node. Per-user secure areas are then swapped in.
    ''' </summary>
    Private Sub populateobjects()
        On Error Resume Next
        eimultilevelmenu1.MaximumDynamicDisplayLevels = eimenulevels
        Dim contents As New DirectoryInfo(MapPath(eivirtpathtoselecteditem))
        Dim contents1 As DirectoryInfo
        For Each contents1 In contents.GetDirectories()

            'retrieve directory name text link and image
            eiselecteditem = contents1.Name


            If caniaccessdir(contents1.FullName, False) = False Then
                eifolderlock = "1"
            Else
                eifolderlock = "0"
            End If


            ' The 2 passed here is the tree depth limit that getdirs uses on views other than the
            ' outer one.
            eigenericitem = getdirs(contents1, 0, Nothing, 2)


            If UCase(eibookmodeon) = "1" Then

                getfiles(contents1, eigenericitem, 0)

            End If
            itemoptions(contents1, eigenericitem, Nothing)


            eiadditemok = 1

            If UCase(eiuseemptyfolders) = "0" Then

                If contents1.GetDirectories.Length = 0 And contents1.GetFiles.Length = 0 Then
                    eiadditemok = 0
                End If

            End If

            Dim eiarrayval1 As String
            If Not eidirectoriestoignore(0) = "" Then
                For Each eiarrayval1 In eidirectoriestoignore
                    If UCase(contents1.Name) = UCase(eiarrayval1) Then
                        eiadditemok = 0
                    End If
                Next
            End If

            If eiadditemok = 1 Then

                If eifolderlock = "1" Then
                    If eidontshowsecureitems = "0" Then
                        If eithispage = "EIDEFAULT.ASPX" Then


                            eigenericitem.ImageUrl = "images/padlock.gif"
                            ' Keeps the lowercased query part of the item's link and carries it to
                            ' the access-denied page.
                            Dim eivardynitem As String = LCase(eigenericitem.NavigateUrl.Split("?")(1))
                            eigenericitem.NavigateUrl = "eierror.aspx?error=accessdenied&" & eivardynitem

                            Me.eimultilevelmenu1.Items.Add(eigenericitem)

                            If UCase(eitopmenutabson) = "1" Then
                                eisinglelevelmenutabno = eisinglelevelmenutabno + 1
                                Dim eiarray1 As String() = eihomemenuitem.Split("/")
                                Dim eiuppernowstring As String = contents1.Name
                                If eiuppernowstring.Contains(eiorderingchar) Then
                                    Dim eiarray As String() = eiuppernowstring.Split(eiorderingchar)
                                    eiuppernowstring = eiarray(1)
                                End If

                                ' The tab whose folder matches the first segment of the home menu
                                ' item gets the active ID. The leading quote opens the id
                                ' attribute, which eilink1 closes.
                                If UCase(contents1.Name) = UCase(eiarray1(0)) Then
                                    eiactivetabid = "'eisinglelevelmenutabnoactive"
                                Else
                                    eiactivetabid = "'eisinglelevelmenutabno" & eisinglelevelmenutabno
                                End If

                                Dim eilink1 As String = "<li id=" & eiactivetabid & "' class='eisinglelevelmenutabno" & eisinglelevelmenutabno & "' onclick=""return selecttab('eisinglelevelmenutabno" & eisinglelevelmenutabno & "');"" >"
                                Dim eianchor As String = "<a href='eierror.aspx?error=accessdenied' target='" & eigenericitem.target & "' >"
                                ' A second copy of each tab points at static content pages and is
                                ' collected in eimenuintextforbuilder.
                                Dim eibuilderanchor As String = "<a  href='content/" & eiuppernowstring & "/default.htm' target='eiiframesf2' >"
                                Dim eilink2 As String = "<span>" & eiuppernowstring & "<img src='images/padlock.gif' style='border-width:0px; vertical-align: bottom;' /></a></li>" & vbCrLf

                                eisinglelevelmenudiv1.InnerHtml = eisinglelevelmenudiv1.InnerHtml & eilink1 _
                                & eianchor & eilink2
                                eimenuintextforbuilder = eimenuintextforbuilder & eilink1 _
                        & eibuilderanchor & eilink2
                            End If
                        Else
                            eigenericitem.NavigateUrl = "eierror.aspx?error=accessdenied&" & Request.QueryString.ToString
                            eigenericitem.ImageUrl = "images/padlock.gif"
                            eisidetreeview1.Nodes.Add(eigenericitem)
                        End If
                    Else
                        'DO NOTHING FOLDER LOCKED AND NOT SHOWN
                    End If
                Else
                    If eithispage = "EIDEFAULT.ASPX" Then
                        Me.eimultilevelmenu1.Items.Add(eigenericitem)
                        If UCase(eitopmenutabson) = "1" Then
                            eisinglelevelmenutabno = eisinglelevelmenutabno + 1
                            Dim eiarray1 As String() = eihomemenuitem.Split("/")
                            Dim eiuppernowstring As String = contents1.Name
                            If eiuppernowstring.Contains(eiorderingchar) Then
                                Dim eiarray As String() = eiuppernowstring.Split(eiorderingchar)
                                eiuppernowstring = eiarray(1)
                            End If

                            If UCase(contents1.Name) = UCase(eiarray1(0)) Then
                                eiactivetabid = "'eisinglelevelmenutabnoactive"
                            Else
                                eiactivetabid = "'eisinglelevelmenutabno" & eisinglelevelmenutabno
                            End If
                            Dim eilink1 As String = "<li id=" & eiactivetabid & "' class='eisinglelevelmenutabno" & eisinglelevelmenutabno & "' onclick=""return selecttab('eisinglelevelmenutabno" & eisinglelevelmenutabno & "');"" >"

                            Dim eianchor As String = "<a href='" & eigenericitem.NavigateUrl & "' target='" & eigenericitem.target & "' >"
                            Dim eibuilderanchor As String = "<a href='content/" & contents1.Name & "/default.htm' target='eiiframesf2' >"

                            Dim eilink2 As String = "<span>" & eiuppernowstring & "</span></a></li>" & vbCrLf
                            eisinglelevelmenudiv1.InnerHtml = eisinglelevelmenudiv1.InnerHtml & eilink1 _
                            & eianchor & eilink2
                            eimenuintextforbuilder = eimenuintextforbuilder & eilink1 _
                        & eibuilderanchor & eilink2
                        End If
                    Else
                        eigenericitem.SelectAction = TreeNodeSelectAction.SelectExpand
                        eigenericitem.PopulateOnDemand = True
                        eisidetreeview1.Nodes.Add(eigenericitem)
                    End If
                End If
            End If
            ' Book mode is cleared after each folder, so a "1" from the layout file adds files to
            ' the first folder processed.
            eibookmodeon = "0"

        Next

        If Not eisecureareasbyloginname(0) = "placeholder" Then

            For eiarrayval As Integer = 0 To eimultilevelmenu1.Items.Count - 1

                Dim eiarrayval1 As String

                For Each eiarrayval1 In eisecureareasbyloginname
                    If UCase(eimultilevelmenu1.Items(eiarrayval).Text) = UCase(eiarrayval1) Then
                        eimultilevelmenu1.Items.RemoveAt(eiarrayval)
                        Dim eigenericitem As New MenuItem(eiarrayval1)
                        Dim eidirectoryinfo As New DirectoryInfo(MapPath(eivirtpathtoselecteditem & "/" & eiarrayval1 & "/" & eimyname))
                        itemoptions(eidirectoryinfo, eigenericitem, Nothing)
                        eimultilevelmenu1.Items.AddAt(eiarrayval, eigenericitem)

                    End If

                Next

            Next


        End If

    End Sub

    ''' <summary>
    ''' Builds a MenuItem on the outer view, or a TreeNode elsewhere, for one folder, and
    ''' recursively adds its subfolders as children. Locking, empty-folder and ignore rules are
    ''' applied to each child.
    ''' </summary>
    Private Function getdirs(ByVal contents1 As DirectoryInfo, ByVal secure As Integer, ByVal securearea As String, ByVal treelevels As Integer) As Object

        On Error Resume Next

        Dim eigenericmenuitem As New MenuItem(contents1.Name)
        Dim eigenerictreenode As New TreeNode(contents1.Name)
        Dim eigenericitem As Object

        If eithispage = "EIDEFAULT.ASPX" Then

            eigenericitem = eigenericmenuitem

        Else

            eigenericitem = eigenerictreenode

        End If


        If Not securearea = Nothing And eithispage = "EIDEFAULT.ASPX" Then
            Return eigenericitem

        End If

        On Error Resume Next
        Dim eifolder As DirectoryInfo

        Dim eiarrayval1 As String

        For Each eifolder In contents1.GetDirectories()

            ' Depth is counted from the segments of the path below the page folder. "content\A\B"
            ' gives an upper bound of 2. The menu stops past eimenulevels + 2, and the tree stops
            ' past treelevels + 1 and marks the node to load on demand instead.
            Dim eifilepath As String = eifolder.FullName.Remove(0, eirealpath.Length)
            Dim eipathfilled() As String = eifilepath.Split("\")
            Dim eigeneric As Object


            If eithispage = "EIDEFAULT.ASPX" Then
                ' Subfolders of one folder share the same depth, so the first one decides for all
                ' of them.
                If eipathfilled.GetUpperBound(0) > eimenulevels + 2 Then

                    Return eigenericitem

                End If
            Else
                If eipathfilled.GetUpperBound(0) > treelevels + 1 Then
                    eigenericitem.SelectAction = TreeNodeSelectAction.SelectExpand
                    eigenericitem.PopulateOnDemand = True
                    Return eigenericitem
                End If
            End If

            ' eifolderlock is a shared field, and the recursive call on the following line also
            ' writes it.
            eifolderlock = "0"
            If caniaccessdir(eifolder.FullName, False) Then

                eifolderlock = "0"
            Else

                eifolderlock = "1"
            End If

            eigeneric = getdirs(eifolder, 0, Nothing, treelevels)

            eiselecteditem = eifolder.Name
            'here if book mode is turned on

            If UCase(eibookmodeon) = "1" Then

                getfiles(eifolder, eigeneric, 0)

            End If
            itemoptions(eifolder, eigeneric, Nothing)

            eiadditemok = 1

            If UCase(eiuseemptyfolders) = "0" Then

                If eifolder.GetDirectories.Length = 0 And eifolder.GetFiles.Length = 0 Then
                    eiadditemok = 0
                End If

            End If


            If Not eidirectoriestoignore(0) = "" Then
                For Each eiarrayval1 In eidirectoriestoignore
                    If UCase(eifolder.Name) = UCase(eiarrayval1) Then
                        eiadditemok = 0
                    End If
                Next
            End If

            If eiadditemok = 1 Then

                If eifolderlock = "1" Then
                    If eidontshowsecureitems = "0" Then
                        eigeneric.NavigateUrl = "eierror.aspx?error=accessdenied&" & Request.QueryString.ToString
                        eigeneric.ImageUrl = "images/padlock.gif"
                        If eithispage = "EIDEFAULT.ASPX" Then
                            eigenericitem.ChildItems.Add(eigeneric)
                        Else
                            eigenericitem.ChildNodes.Add(eigeneric)
                        End If

                    Else
                        'if folder locked and don't show secure items do nothing

                    End If

                Else

                    If eithispage = "EIDEFAULT.ASPX" Then
                        eigenericitem.ChildItems.Add(eigeneric)
                    Else
                        eigenericitem.ChildNodes.Add(eigeneric)
                    End If

                End If
            End If

            eibookmodeon = "0"

        Next

        Return eigenericitem

    End Function


    ''' <summary>
    ''' Adds one item per file in a folder, named without its extension and linked straight to the
    ''' file through itemoptions. Files in the ignore list, compared by full name without case, are
    ''' skipped. isroot 1 adds items at the top level with tab HTML; the callers here pass 0, which
    ''' adds them as children of item1.
    ''' </summary>
    Private Sub getfiles(ByVal contents1 As DirectoryInfo, ByVal item1 As Object, ByVal isroot As Integer)

        Dim eifile As FileInfo
        Dim eifilename As String

        For Each eifile In contents1.GetFiles()
            eiselecteditem = contents1.Name
            eifilename = Path.GetFileNameWithoutExtension(eifile.Name)
            Dim item2 As Object
            If eithispage = "EIDEFAULT.ASPX" Then
                item2 = New MenuItem(eifilename)
            Else
                item2 = New TreeNode(eifilename)
            End If

            itemoptions(contents1, item2, eifile.Name)

            eiadditemok = 1

            If Not eifilestoignore(0) = "" Then

                Dim eiarrayval As String

                For Each eiarrayval In eifilestoignore
                    If UCase(eifile.Name) = UCase(eiarrayval) Then
                        eiadditemok = 0
                    End If

                Next

            End If
            If eiadditemok = 1 Then

                If isroot = 1 Then

                    If eithispage = "EIDEFAULT.ASPX" Then

                        Me.eimultilevelmenu1.Items.Add(item2) 'adds to the multilevel menu


                        If UCase(eitopmenutabson) = "1" Then
                            eisinglelevelmenutabno = eisinglelevelmenutabno + 1
                            Dim eiarray1 As String() = eihomemenuitem.Split("/")
                            If UCase(eifile.Name) = UCase(eiarray1(0)) Then
                                eiactivetabid = "'eisinglelevelmenutabnoactive"
                            Else
                                eiactivetabid = "'eisinglelevelmenutabno" & eisinglelevelmenutabno
                            End If

                            Dim eilink1 As String = "<li id=" & eiactivetabid & "' class='eisinglelevelmenutabno" & eisinglelevelmenutabno & "' onclick=""return selecttab('eisinglelevelmenutabno" & eisinglelevelmenutabno & "');"" >"
                            Dim eianchor As String = "<a href='" & item2.NavigateUrl & "' target='" & item2.target & "' >"
                            Dim eibuilderanchor As String = "<a href='content/" & eifile.Name & "/default.htm' target='eiiframesf2' >"
                            Dim eilink2 As String = "<span>" & eifile.Name & "</span></a></li>" & vbCrLf

                            eisinglelevelmenudiv1.InnerHtml = eisinglelevelmenudiv1.InnerHtml & eilink1 _
                            & eianchor & eilink2
                            eimenuintextforbuilder = eimenuintextforbuilder & eilink1 _
                            & eibuilderanchor & eilink2
                        End If
                    Else
                        eisidetreeview1.Nodes.Add(item2)

                    End If
                Else

                    If eithispage = "EIDEFAULT.ASPX" Then
                        item1.Childitems.Add(item2)
                    Else
                        item1.Childnodes.Add(item2)
                    End If


                End If
            End If

        Next

    End Sub
    ''' <summary>
    ''' Shows an alert by adding a script block to the page. Apostrophes and slashes in the message
    ''' are replaced first so they cannot break the script string, and Nothing becomes "No Text".
    ''' </summary>
    Private Sub eimessagebox1(ByVal message As String)

        Dim eilabel As New Label

        If Not message Is Nothing Then
            message = message.Replace("'", "~").Replace("/", "-").Replace("\", "-")
        Else
            message = "No Text"
        End If

        eilabel.Text = "<script language='javascript'>" _
        & Environment.NewLine _
        & "window.alert(""" & message & """)</script>"

        Page.Controls.Add(eilabel)

    End Sub

    ''' <summary>
    ''' Server controls from the markup. checkthispagename shows one view's container and renames
    ''' the shared html, body and form elements.
    ''' </summary>
    Protected WithEvents eititle1 As Global.System.Web.UI.HtmlControls.HtmlTitle

    Protected WithEvents eidefaulthead1 As Global.System.Web.UI.HtmlControls.HtmlHead

    Protected WithEvents eibodyScriptManager1 As Global.System.Web.UI.ScriptManager

    Protected WithEvents eiheaderdiv1 As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    Protected WithEvents eisinglelevelmenudiv1 As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    Protected WithEvents eimultilevelmenu1 As Global.System.Web.UI.WebControls.Menu

    Protected WithEvents eimultilevelmenudiv1 As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    Protected WithEvents eisidemenubuttondiv1 As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    Protected WithEvents eisidemenunobuttondiv1 As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    Protected WithEvents eiiframesf2 As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    Protected WithEvents eiiframesf2wrap As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    Protected WithEvents eisidelabel1 As Global.System.Web.UI.WebControls.HyperLink

    Protected WithEvents eisidetable1 As Global.System.Web.UI.HtmlControls.HtmlTable

    Protected WithEvents eisidelabeldiv1 As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    Protected WithEvents eisidetreeview1 As Global.System.Web.UI.WebControls.TreeView

    Protected WithEvents eisidetreeview1div1 As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    Protected WithEvents eisidetreeview1div1wrapper As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    Protected WithEvents eitimedate2 As Global.System.Web.UI.HtmlControls.HtmlAnchor

    Protected WithEvents eibarlowerdiv1 As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    Protected WithEvents eisidediv1 As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    Protected WithEvents eilowersideframe1 As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    Protected WithEvents eilowerbodyframe1 As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    Protected WithEvents eilowerdiv1 As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    Protected WithEvents eibuildupdateprogress1 As Global.System.Web.UI.UpdateProgress

    Protected WithEvents eidefaultform1 As Global.System.Web.UI.HtmlControls.HtmlForm

    Protected WithEvents eidefaultbody1 As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    Protected WithEvents eidefaulthtml1 As Global.System.Web.UI.HtmlControls.HtmlGenericControl

End Class
