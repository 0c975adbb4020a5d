Imports System.IO
Imports System.IO.File
Imports System.Diagnostics.FileVersionInfo
Imports CIODMLib

Partial Class eibuild
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Builds the full text of the settings file from the page's boxes, backs up and overwrites
    ''' three ini files with that same text, then runs the check and build steps. Each key is
    ''' written as one "key=value" line, in the order below. Nothing is validated here, so whatever
    ''' a box holds is saved as typed.
    ''' </summary>
    Protected Sub eibuildsubmitbutton1Clk()
        ' These two texts have no boxes; they are kept as the settings file holds them.
        readsettingsfiles()
        ' Array.BinarySearch only finds a key if eisettingvar is sorted in the default string
        ' order. If the key is absent it returns a negative number, and indexing eisettingval with
        ' that throws before anything is written.
        einocontentpagepretext = eisettingval(Array.BinarySearch(eisettingvar, "nocontentpagepretext"))
        einocontentpageposttext = eisettingval(Array.BinarySearch(eisettingvar, "nocontentpageposttext"))
        ' Plain assignment, not an append, so any text left in the shared eiwritefilecontents from
        ' an earlier call is discarded. A box value that itself contains a line break would become
        ' extra lines in the saved file.
        eiwritefilecontents = "defaultrootpath=" & defaultrootpath.Text & ControlChars.NewLine
        eiwritefilecontents = eiwritefilecontents & "directoriestoignore=" & directoriestoignore.Text & ControlChars.NewLine
        eiwritefilecontents = eiwritefilecontents & "dontshowsecureitems=" & dontshowsecureitems.Text & ControlChars.NewLine
        eiwritefilecontents = eiwritefilecontents & "filestoignore=" & filestoignore.Text & ControlChars.NewLine
        eiwritefilecontents = eiwritefilecontents & "filestoincludeinsearchoptions=" & filestoincludeinsearchoptions.Text & ControlChars.NewLine
        eiwritefilecontents = eiwritefilecontents & "headerautosizetologoheight=" & headerautosizetologoheight.Text & ControlChars.NewLine
        eiwritefilecontents = eiwritefilecontents & "headerheight=" & headerheight.Text & ControlChars.NewLine
        eiwritefilecontents = eiwritefilecontents & "headertext=" & headertext.Text & ControlChars.NewLine
        eiwritefilecontents = eiwritefilecontents & "headertextfromleft=" & headertextfromleft.Text & ControlChars.NewLine
        eiwritefilecontents = eiwritefilecontents & "headertextfromtop=" & headertextfromtop.Text & ControlChars.NewLine
        eiwritefilecontents = eiwritefilecontents & "homemenuitem=" & homemenuitem.Text & ControlChars.NewLine
        eiwritefilecontents = eiwritefilecontents & "imagetypesforthumbs=" & imagetypesforthumbs.Text & ControlChars.NewLine
        eiwritefilecontents = eiwritefilecontents & "iprangesallowedtoseebackendfoldersicon=" & iprangesallowedtoseebackendfoldersicon.Text & ControlChars.NewLine
        eiwritefilecontents = eiwritefilecontents & "iprangesallowedtoseeeditcolumn=" & iprangesallowedtoseeeditcolumn.Text & ControlChars.NewLine
        eiwritefilecontents = eiwritefilecontents & "logofromleft=" & logofromleft.Text & ControlChars.NewLine
        eiwritefilecontents = eiwritefilecontents & "logofromtop=" & logofromtop.Text & ControlChars.NewLine
        eiwritefilecontents = eiwritefilecontents & "logoname=" & logoname.Text & ControlChars.NewLine
        eiwritefilecontents = eiwritefilecontents & "menufromleft=" & menufromleft.Text & ControlChars.NewLine
        eiwritefilecontents = eiwritefilecontents & "menulevels=" & menulevels.Text & ControlChars.NewLine
        eiwritefilecontents = eiwritefilecontents & "treelevels=" & treelevels.Text & ControlChars.NewLine
        ' These two values come from the lookups above rather than from controls, so each save
        ' writes them back exactly as they were read.
        eiwritefilecontents = eiwritefilecontents & "nocontentpageposttext=" & einocontentpageposttext & ControlChars.NewLine
        eiwritefilecontents = eiwritefilecontents & "nocontentpagepretext=" & einocontentpagepretext & ControlChars.NewLine
        eiwritefilecontents = eiwritefilecontents & "orderingchar=" & orderingchar.Text & ControlChars.NewLine
        eiwritefilecontents = eiwritefilecontents & "resultsperpage=" & resultsperpage.Text & ControlChars.NewLine
        eiwritefilecontents = eiwritefilecontents & "screenwidth=" & screenwidth.Text & ControlChars.NewLine
        eiwritefilecontents = eiwritefilecontents & "secureareasbyloginname=" & secureareasbyloginname.Text & ControlChars.NewLine
        eiwritefilecontents = eiwritefilecontents & "sidemenuexpanddepth=" & sidemenuexpanddepth.Text & ControlChars.NewLine
        eiwritefilecontents = eiwritefilecontents & "sidewidth=" & sidewidth.Text & ControlChars.NewLine
        eiwritefilecontents = eiwritefilecontents & "smtpservernameoripaddress=" & smtpservernameoripaddress.Text & ControlChars.NewLine
        eiwritefilecontents = eiwritefilecontents & "smtpserverpassword=" & smtpserverpassword.Text & ControlChars.NewLine
        eiwritefilecontents = eiwritefilecontents & "smtpserverport=" & smtpserverport.Text & ControlChars.NewLine
        eiwritefilecontents = eiwritefilecontents & "smtpserverusername=" & smtpserverusername.Text & ControlChars.NewLine
        eiwritefilecontents = eiwritefilecontents & "topmenutabson=" & topmenutabson.Text & ControlChars.NewLine
        eiwritefilecontents = eiwritefilecontents & "uncshare=" & uncshare.Text & ControlChars.NewLine
        eiwritefilecontents = eiwritefilecontents & "uploadablefiles=" & uploadablefiles.Text & ControlChars.NewLine
        eiwritefilecontents = eiwritefilecontents & "useemptyfolders=" & useemptyfolders.Text & ControlChars.NewLine
        eiwritefilecontents = eiwritefilecontents & "usersandgroupstoapplymodifyaccesstosecureareas=" & usersandgroupstoapplymodifyaccesstosecureareas.Text & ControlChars.NewLine
        eiwritefilecontents = eiwritefilecontents & "titletext=" & titletext.Text & ControlChars.NewLine
        eiwritefilecontents = eiwritefilecontents & "defaultfonthovercolour=" & defaultfonthovercolour.Text & ControlChars.NewLine
        eiwritefilecontents = eiwritefilecontents & "headertextcolour=" & headertextcolour.Text & ControlChars.NewLine
        eiwritefilecontents = eiwritefilecontents & "topmenuforecolour=" & topmenuforecolour.Text & ControlChars.NewLine
        eiwritefilecontents = eiwritefilecontents & "topmenubackgroundcolour=" & topmenubackgroundcolour.Text & ControlChars.NewLine
        eiwritefilecontents = eiwritefilecontents & "topmenubackgroundimage=" & topmenubackgroundimage.Text & ControlChars.NewLine
        eiwritefilecontents = eiwritefilecontents & "topmenubackgroundimageorientation=" & topmenubackgroundimageorientation.Text & ControlChars.NewLine
        eiwritefilecontents = eiwritefilecontents & "topmenuhoverforecolour=" & topmenuhoverforecolour.Text & ControlChars.NewLine
        eiwritefilecontents = eiwritefilecontents & "topmenuhoverbackcolour=" & topmenuhoverbackcolour.Text & ControlChars.NewLine
        eiwritefilecontents = eiwritefilecontents & "topmenuforecolorpopout=" & topmenuforecolorpopout.Text & ControlChars.NewLine
        eiwritefilecontents = eiwritefilecontents & "topmenubackcolorpopout=" & topmenubackcolorpopout.Text & ControlChars.NewLine
        eiwritefilecontents = eiwritefilecontents & "topmenupopoutbordercolor=" & topmenupopoutbordercolor.Text & ControlChars.NewLine
        eiwritefilecontents = eiwritefilecontents & "topmenutabsforecolour=" & topmenutabsforecolour.Text & ControlChars.NewLine
        ' Skin settings continue in the same text. They are not split out: every key from every
        ' section ends up in each of the three files written below.
        eiwritefilecontents = eiwritefilecontents & "frametransparency=" & frametransparency.Text & ControlChars.NewLine
        eiwritefilecontents = eiwritefilecontents & "tabcolour=" & tabcolour.Text & ControlChars.NewLine
        eiwritefilecontents = eiwritefilecontents & "genericbackgroundcolour=" & genericbackgroundcolour.Text & ControlChars.NewLine
        eiwritefilecontents = eiwritefilecontents & "genericbackgroundimage=" & genericbackgroundimage.Text & ControlChars.NewLine
        eiwritefilecontents = eiwritefilecontents & "backgroundcolour=" & backgroundcolour.Text & ControlChars.NewLine
        eiwritefilecontents = eiwritefilecontents & "backgroundimage=" & backgroundimage.Text & ControlChars.NewLine
        eiwritefilecontents = eiwritefilecontents & "headerbackgroundcolour=" & headerbackgroundcolour.Text & ControlChars.NewLine
        eiwritefilecontents = eiwritefilecontents & "headerbackgroundimage=" & headerbackgroundimage.Text & ControlChars.NewLine
        eiwritefilecontents = eiwritefilecontents & "headerbackgroundimageorientation=" & headerbackgroundimageorientation.Text & ControlChars.NewLine
        eiwritefilecontents = eiwritefilecontents & "bodybackgroundcolour=" & bodybackgroundcolour.Text & ControlChars.NewLine
        eiwritefilecontents = eiwritefilecontents & "bodybackgroundimage=" & bodybackgroundimage.Text & ControlChars.NewLine
        eiwritefilecontents = eiwritefilecontents & "bodybackgroundimageorientation=" & bodybackgroundimageorientation.Text & ControlChars.NewLine
        eiwritefilecontents = eiwritefilecontents & "mainbordercolour=" & mainbordercolour.Text & ControlChars.NewLine
        eiwritefilecontents = eiwritefilecontents & "filelistheaderbackgroundcolour=" & filelistheaderbackgroundcolour.Text & ControlChars.NewLine
        eiwritefilecontents = eiwritefilecontents & "filelistheaderbackgroundimage=" & filelistheaderbackgroundimage.Text & ControlChars.NewLine
        eiwritefilecontents = eiwritefilecontents & "filelistcolour=" & filelistcolour.Text & ControlChars.NewLine
        eiwritefilecontents = eiwritefilecontents & "filelistheadercolour=" & filelistheadercolour.Text & ControlChars.NewLine
        eiwritefilecontents = eiwritefilecontents & "filelisthovercolour=" & filelisthovercolour.Text & ControlChars.NewLine
        eiwritefilecontents = eiwritefilecontents & "filelistbackcolour1=" & filelistbackcolour1.Text & ControlChars.NewLine
        eiwritefilecontents = eiwritefilecontents & "filelistbackcolour2=" & filelistbackcolour2.Text & ControlChars.NewLine
        eiwritefilecontents = eiwritefilecontents & "sidebackgroundcolour=" & sidebackgroundcolour.Text & ControlChars.NewLine
        eiwritefilecontents = eiwritefilecontents & "sidebackgroundimage=" & sidebackgroundimage.Text & ControlChars.NewLine
        eiwritefilecontents = eiwritefilecontents & "sidebackgroundimageorientation=" & sidebackgroundimageorientation.Text & ControlChars.NewLine
        eiwritefilecontents = eiwritefilecontents & "sidewhereamiforecolour=" & sidewhereamiforecolour.Text & ControlChars.NewLine
        eiwritefilecontents = eiwritefilecontents & "sidemenuforecolour=" & sidemenuforecolour.Text & ControlChars.NewLine
        eiwritefilecontents = eiwritefilecontents & "sidemenuhoverforecolour=" & sidemenuhoverforecolour.Text & ControlChars.NewLine
        eiwritefilecontents = eiwritefilecontents & "sidemenuhoverbackcolour=" & sidemenuhoverbackcolour.Text & ControlChars.NewLine
        eiwritefilecontents = eiwritefilecontents & "sidemenuselectedforecolour=" & sidemenuselectedforecolour.Text & ControlChars.NewLine
        eiwritefilecontents = eiwritefilecontents & "sidemenuselectedbackcolour=" & sidemenuselectedbackcolour.Text & ControlChars.NewLine
        eiwritefilecontents = eiwritefilecontents & "nocontentpageforecolour=" & nocontentpageforecolour.Text & ControlChars.NewLine
        eiwritefilecontents = eiwritefilecontents & "nocontentpagebackcolour=" & nocontentpagebackcolour.Text & ControlChars.NewLine
        ' Seven groups, bg0 to bg6, each hold four keys: two colours, an image height and an image
        ' name. Adding a group means adding its four lines here and its boxes on the page.
        eiwritefilecontents = eiwritefilecontents & "bg0colour1=" & bg0colour1.Text & ControlChars.NewLine
        eiwritefilecontents = eiwritefilecontents & "bg0colour2=" & bg0colour2.Text & ControlChars.NewLine
        eiwritefilecontents = eiwritefilecontents & "bg0imageheight=" & bg0imageheight.Text & ControlChars.NewLine
        eiwritefilecontents = eiwritefilecontents & "bg0imagename=" & bg0imagename.Text & ControlChars.NewLine
        eiwritefilecontents = eiwritefilecontents & "bg1colour1=" & bg1colour1.Text & ControlChars.NewLine
        eiwritefilecontents = eiwritefilecontents & "bg1colour2=" & bg1colour2.Text & ControlChars.NewLine
        eiwritefilecontents = eiwritefilecontents & "bg1imageheight=" & bg1imageheight.Text & ControlChars.NewLine
        eiwritefilecontents = eiwritefilecontents & "bg1imagename=" & bg1imagename.Text & ControlChars.NewLine
        eiwritefilecontents = eiwritefilecontents & "bg2colour1=" & bg2colour1.Text & ControlChars.NewLine
        eiwritefilecontents = eiwritefilecontents & "bg2colour2=" & bg2colour2.Text & ControlChars.NewLine
        eiwritefilecontents = eiwritefilecontents & "bg2imagename=" & bg2imagename.Text & ControlChars.NewLine
        eiwritefilecontents = eiwritefilecontents & "bg2imageheight=" & bg2imageheight.Text & ControlChars.NewLine
        eiwritefilecontents = eiwritefilecontents & "bg3colour1=" & bg3colour1.Text & ControlChars.NewLine
        eiwritefilecontents = eiwritefilecontents & "bg3colour2=" & bg3colour2.Text & ControlChars.NewLine
        eiwritefilecontents = eiwritefilecontents & "bg3imageheight=" & bg3imageheight.Text & ControlChars.NewLine
        eiwritefilecontents = eiwritefilecontents & "bg3imagename=" & bg3imagename.Text & ControlChars.NewLine
        eiwritefilecontents = eiwritefilecontents & "bg4colour1=" & bg4colour1.Text & ControlChars.NewLine
        eiwritefilecontents = eiwritefilecontents & "bg4colour2=" & bg4colour2.Text & ControlChars.NewLine
        eiwritefilecontents = eiwritefilecontents & "bg4imageheight=" & bg4imageheight.Text & ControlChars.NewLine
        eiwritefilecontents = eiwritefilecontents & "bg4imagename=" & bg4imagename.Text & ControlChars.NewLine
        eiwritefilecontents = eiwritefilecontents & "bg5colour1=" & bg5colour1.Text & ControlChars.NewLine
        eiwritefilecontents = eiwritefilecontents & "bg5colour2=" & bg5colour2.Text & ControlChars.NewLine
        eiwritefilecontents = eiwritefilecontents & "bg5imageheight=" & bg5imageheight.Text & ControlChars.NewLine
        eiwritefilecontents = eiwritefilecontents & "bg5imagename=" & bg5imagename.Text & ControlChars.NewLine
        eiwritefilecontents = eiwritefilecontents & "bg6colour1=" & bg6colour1.Text & ControlChars.NewLine
        eiwritefilecontents = eiwritefilecontents & "bg6colour2=" & bg6colour2.Text & ControlChars.NewLine
        eiwritefilecontents = eiwritefilecontents & "bg6imageheight=" & bg6imageheight.Text & ControlChars.NewLine
        eiwritefilecontents = eiwritefilecontents & "bg6imagename=" & bg6imagename.Text & ControlChars.NewLine
        eiwritefilecontents = eiwritefilecontents & "defaultfont=" & defaultfont.Text & ControlChars.NewLine
        eiwritefilecontents = eiwritefilecontents & "defaultfontcolour=" & defaultfontcolour.Text & ControlChars.NewLine
        eiwritefilecontents = eiwritefilecontents & "defaultfontsize=" & defaultfontsize.Text & ControlChars.NewLine
        eiwritefilecontents = eiwritefilecontents & "defaultfontweight=" & defaultfontweight.Text & ControlChars.NewLine
        eiwritefilecontents = eiwritefilecontents & "defaultfontdecoration=" & defaultfontdecoration.Text & ControlChars.NewLine
        eiwritefilecontents = eiwritefilecontents & "defaultfonthoverdecoration=" & defaultfonthoverdecoration.Text & ControlChars.NewLine
        eiwritefilecontents = eiwritefilecontents & "headertextfont=" & headertextfont.Text & ControlChars.NewLine
        eiwritefilecontents = eiwritefilecontents & "headertextfontsize=" & headertextfontsize.Text & ControlChars.NewLine
        eiwritefilecontents = eiwritefilecontents & "headertextfontweight=" & headertextfontweight.Text & ControlChars.NewLine

        Try
            ' The current file is copied to a .bak in the page's folder before it is overwritten.
            ' With overwrite:=True each save replaces the previous backup, so only one earlier
            ' version is kept. If eisettings.ini does not exist, CopyFile throws and the catch
            ' below reports the message, so nothing is written.
            My.Computer.FileSystem.CopyFile(Server.MapPath("eisettings.ini"), Server.MapPath(".") & "\" & "eisettings.bak", overwrite:=True)
            ' WriteAllText replaces the whole file in one call and, with no encoding given, writes
            ' UTF-8 without a byte order mark.
            System.IO.File.WriteAllText(Server.MapPath("eisettings.ini"), eiwritefilecontents)
            My.Computer.FileSystem.CopyFile(Server.MapPath("eiskin.ini"), Server.MapPath(".") & "\" & "eiskin.bak", overwrite:=True)
            ' eiskin.ini receives the same combined text as eisettings.ini, not only the skin
            ' keys.
            System.IO.File.WriteAllText(Server.MapPath("eiskin.ini"), eiwritefilecontents)
            My.Computer.FileSystem.CopyFile(Server.MapPath("eigradients.ini"), Server.MapPath(".") & "\" & "eigradients.bak", overwrite:=True)
            System.IO.File.WriteAllText(Server.MapPath("eigradients.ini"), eiwritefilecontents)
            ' These run only after all three files are written, so they act on the text just
            ' saved. An exception from either still lands in the catch, but the ini files have
            ' already been replaced by then.
            eierrorchecksettingsfiles()
            Build()
            ' The Contains check stops the suffix from piling up on repeated saves. For example,
            ' "Save" becomes "Save - Ok" and stays that way on the next click.
            If eibuildsubmitbutton1.Text.Contains(" - Ok") = False Then
                eibuildsubmitbutton1.Text = eibuildsubmitbutton1.Text + " - Ok"
            End If

            ' On success, all three option tables collapse and their toggle buttons go back to
            ' their "Show ..." captions and the stdbutton style.
            eibuildupdatepanel2Label1.Text = "Success"
            eibuildtable1.Visible = False
            eilinkbutton1.CssClass = "stdbutton"
            eilinkbutton1.Text = "Show Standard Options"
            eibuildtable2.Visible = False
            eilinkbutton2.CssClass = "stdbutton"
            eilinkbutton2.Text = "Show Skin Options"
            eibuildtable3.Visible = False
            eilinkbutton3.CssClass = "stdbutton"
            eilinkbutton3.Text = "Show Gradient Creator Options"
        Catch ex As Exception
            ' Steps that finished before the failure are not rolled back. For example, if copying
            ' eiskin.ini fails, eisettings.ini already holds the new text and eisettings.bak holds
            ' the previous version.
            eibuildupdatepanel2Label1.Text = ex.Message
        End Try
    End Sub
    ''' <summary>
    ''' Uses the Indexing Service admin objects from CIODMLib. It first enables content indexing,
    ''' then stops and starts the service through a second admin object so the service picks up the
    ''' current catalog set. Any failure shows "Failed - " with the message in the catalog panel's
    ''' label.
    ''' </summary>
    Protected Sub eirestartindexingservice_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles eirestartindexingservice.Click
        Try
            Dim enablingIndexServer As New AdminIndexServerClass
            enablingIndexServer.EnableCI(True)
            Dim indexserver As AdminIndexServer = New AdminIndexServer
            indexserver.Stop()
            indexserver.Start()
            If eirestartindexingservice.Text.Contains(" - Ok") = False Then
                eirestartindexingservice.Text = eirestartindexingservice.Text + " - Ok"
            End If
            eibuildupdatepanel3Label1.Text = "Success"
        Catch ex As Exception
            eibuildupdatepanel3Label1.Text = "Failed - " & ex.Message
        End Try
    End Sub
    ''' <summary>
    ''' Toggles the network-location panel and swaps the button caption to match. The empty catch
    ''' means any exception here is silently ignored.
    ''' </summary>
    Protected Sub eibuildenableindexingfornetloc_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles eibuildenableindexingfornetloc.Click
        Try
            If eibuildupdatepanel4.Visible = True Then
                eibuildupdatepanel4.Visible = False
                eibuildenableindexingfornetloc.Text = "Add Indexing for Network Location"
            Else
                eibuildupdatepanel4.Visible = True
                eibuildenableindexingfornetloc.Text = "Hide - Add Indexing for Network"
            End If
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Creates a catalog named after this site's folder and adds the site's content root to it as
    ''' an indexed scope. For a page folder such as C:\web\intranet, the catalog is "intranetCat"
    ''' and its storage folder is the sibling C:\web\intranetCat.
    ''' </summary>
    Protected Sub eibuildaddintranetcatalog_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles eibuildaddintranetcatalog.Click
        readsettingsfiles()
        Dim realpath As String
        Dim catalogname As String
        ' eivirtpath and eidefaultrootpath are shared fields read after readsettingsfiles above.
        ' Their joined virtual path is mapped to the physical folder that becomes the catalog's
        ' scope.
        eivirtpathtorootitem = eivirtpath & eidefaultrootpath
        eirealpathtoroot = Server.MapPath(eivirtpathtorootitem)

        Dim indexserver As New AdminIndexServer
        ' MapPath(".") resolves to the folder of the current page, so the catalog name depends on
        ' where this page is deployed.
        catalogname = My.Computer.FileSystem.GetDirectoryInfo(MapPath(".")).Name & "Cat"
        ' Assign the realpath variable.
        realpath = My.Computer.FileSystem.GetDirectoryInfo(MapPath(".")).Parent.FullName & "\" & catalogname

        Try
            'Start the CI service.
            indexserver.Start()

            ' The service is started before AddCatalog, then stopped so the registry values below
            ' can be written under the new catalog's key, then started again.
            indexserver.AddCatalog(catalogname, realpath)
            indexserver.Stop()

            ' SetValue creates the catalog key if it is missing. All three values are written as
            ' DWORDs. Writing under HKEY_LOCAL_MACHINE requires the web process to have write
            ' rights there; otherwise the catch reports the exception.
            My.Computer.Registry.SetValue("HKEY_LOCAL_MACHINE\SYSTEM\CurrentControlSet\Control\ContentIndex\Catalogs\" & catalogname, "FilterFilesWithUnknownExtensions", 1, Microsoft.Win32.RegistryValueKind.DWord)
            My.Computer.Registry.SetValue("HKEY_LOCAL_MACHINE\SYSTEM\CurrentControlSet\Control\ContentIndex\Catalogs\" & catalogname, "MaxCharacterization", 180, Microsoft.Win32.RegistryValueKind.DWord)
            My.Computer.Registry.SetValue("HKEY_LOCAL_MACHINE\SYSTEM\CurrentControlSet\Control\ContentIndex\Catalogs\" & catalogname, "GenerateCharacterization", 1, Microsoft.Win32.RegistryValueKind.DWord)
            indexserver.Start()

            ' The catalog is looked up by name only after the restart above, and the content root
            ' is then added to it.
            Dim catalogadm As CatAdm = indexserver.GetCatalogByName(catalogname)
            ' Adds the content root to the catalog as an inclusion (not excluded) scope.
            Dim inclusionscope As ScopeAdm = catalogadm.AddScope(eirealpathtoroot, False)
            ' eibuilshowcatalogs_Click lists a catalog only if it has a scope with this
            ' "<folder>CatRootScope" alias. Changing this suffix would hide catalogs from that
            ' list.
            inclusionscope.Alias = catalogname & "RootScope"

            If eibuildaddintranetcatalog.Text.Contains(" - Ok") = False Then
                eibuildaddintranetcatalog.Text = eibuildaddintranetcatalog.Text + " - Ok"
            End If

            ' Start is called here and again after the Try, so the service is asked to run whether
            ' the steps above succeed or fail.
            indexserver.Start()
            ' When the list is showing, it is rebuilt from every catalog key in the registry. This
            ' is not filtered by root-scope alias the way eibuilshowcatalogs_Click filters it.
            If eiradiobuttonlist1.Visible Then
                eiradiobuttonlist1.Items.Clear()
                Dim catalog As String
                For Each catalog In My.Computer.Registry.LocalMachine.OpenSubKey("SYSTEM\CurrentControlSet\Control\ContentIndex\Catalogs\").GetSubKeyNames
                    eiradiobuttonlist1.Items.Add(catalog)
                Next
            End If
            eibuildupdatepanel3Label1.Text = "Success"
        Catch ex As Exception
            eibuildupdatepanel3Label1.Text = "Failed - " & ex.Message
        End Try
        indexserver.Start()
    End Sub
    ''' <summary>
    ''' Adds a catalog with a user-chosen name that indexes a network share, using the user name and
    ''' password typed on the page. Results and validation messages go to message1 rather than the
    ''' panel label the other handlers use.
    ''' </summary>
    Protected Sub eibuildaddothercatalog_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles eibuildaddothercatalog.Click
        ' Names of fewer than two characters are rejected. For example, "a" fails, while "ab"
        ' passes on to the next check.
        If friendlytextbox.Text.Length < 2 Then
            message1.Text = "Friendly Name too Short"
            Exit Sub
        End If
        ' The name becomes both a folder name and a registry key name. So any character invalid in
        ' a file name, including "\", is rejected, as are names made only of dots and spaces, such
        ' as "..".
        If friendlytextbox.Text.IndexOfAny(Path.GetInvalidFileNameChars()) >= 0 OrElse friendlytextbox.Text.Trim("."c, " "c).Length = 0 Then
            message1.Text = "Friendly Name not valid"
            Exit Sub
        End If

        readsettingsfiles()
        Dim realpath As String
        Dim catalogname As String
        eivirtpathtorootitem = eivirtpath & eidefaultrootpath
        eirealpathtoroot = Server.MapPath(eivirtpathtorootitem)

        Dim indexserver As New AdminIndexServer
        ' The catalog name is the typed name, used as is, and its storage folder is a sibling of
        ' the page's folder with that same name.
        catalogname = friendlytextbox.Text

        realpath = My.Computer.FileSystem.GetDirectoryInfo(MapPath(".")).Parent.FullName & "\" & catalogname

        Try
            'Start the CI service.
            indexserver.Start()

            ' The same start, add, stop, registry values and restart sequence as for the intranet
            ' catalog, so both kinds of catalog get identical indexing settings.
            indexserver.AddCatalog(catalogname, realpath)
            indexserver.Stop()

            My.Computer.Registry.SetValue("HKEY_LOCAL_MACHINE\SYSTEM\CurrentControlSet\Control\ContentIndex\Catalogs\" & catalogname, "FilterFilesWithUnknownExtensions", 1, Microsoft.Win32.RegistryValueKind.DWord)
            My.Computer.Registry.SetValue("HKEY_LOCAL_MACHINE\SYSTEM\CurrentControlSet\Control\ContentIndex\Catalogs\" & catalogname, "MaxCharacterization", 180, Microsoft.Win32.RegistryValueKind.DWord)
            My.Computer.Registry.SetValue("HKEY_LOCAL_MACHINE\SYSTEM\CurrentControlSet\Control\ContentIndex\Catalogs\" & catalogname, "GenerateCharacterization", 1, Microsoft.Win32.RegistryValueKind.DWord)
            indexserver.Start()

            Dim catalogadm As CatAdm = indexserver.GetCatalogByName(catalogname)
            ' Adds the network share to the catalog as an inclusion (not excluded) scope.
            Dim inclusionscope As ScopeAdm = catalogadm.AddScope(networksharetextbox.Text, False, usertextbox.Text, passwordtextbox.Text)
            ' The alias is built from the site's own catalog name, not the typed name. This is
            ' what lets eibuilshowcatalogs_Click list this share catalog alongside the site's
            ' catalog.
            Dim rootcatalogname As String
            rootcatalogname = My.Computer.FileSystem.GetDirectoryInfo(MapPath(".")).Name & "Cat"
            inclusionscope.Alias = rootcatalogname & "RootScope"

            If eibuildaddothercatalog.Text.Contains(" - Ok") = False Then
                eibuildaddothercatalog.Text = eibuildaddothercatalog.Text + " - Ok"
            End If

            ' When the list is showing, it is refreshed with every catalog key in the registry,
            ' unfiltered.
            indexserver.Start()
            If eiradiobuttonlist1.Visible Then
                eiradiobuttonlist1.Items.Clear()
                Dim catalog As String
                For Each catalog In My.Computer.Registry.LocalMachine.OpenSubKey("SYSTEM\CurrentControlSet\Control\ContentIndex\Catalogs\").GetSubKeyNames
                    eiradiobuttonlist1.Items.Add(catalog)
                Next
            End If

            message1.Text = "Success"
        Catch ex As Exception
            message1.Text = "Failed - " & ex.Message
        End Try
        ' Runs after the Try as well, so the service is asked to start even when adding the
        ' catalog failed.
        indexserver.Start()
    End Sub
    Protected Sub eiradiobuttonlist1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles eiradiobuttonlist1.SelectedIndexChanged
        ' The remove button appears only once a catalog has been picked, which gives the remove
        ' handler a selected value to work with.
        eibuilremovecatalogbutton1.Visible = True
    End Sub
    Protected Sub eibuilremovecatalogbutton1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles eibuilremovecatalogbutton1.Click
        ' Removes the selected catalog by deleting its whole registry key tree while the service
        ' is stopped. Only the registry entry is removed; this code does not delete the catalog's
        ' storage folder.
        Dim indexserver As New AdminIndexServer
        Try
            indexserver.Stop()
            My.Computer.Registry.LocalMachine.DeleteSubKeyTree("SYSTEM\CurrentControlSet\Control\ContentIndex\Catalogs\" & eiradiobuttonlist1.SelectedValue)
            indexserver.Start()
            ' After removal, the list is rebuilt from all registry catalog keys, not with the
            ' alias filter used when the list is first shown.
            eiradiobuttonlist1.Items.Clear()
            Dim catalog As String
            For Each catalog In My.Computer.Registry.LocalMachine.OpenSubKey("SYSTEM\CurrentControlSet\Control\ContentIndex\Catalogs\").GetSubKeyNames
                eiradiobuttonlist1.Items.Add(catalog)
            Next
            eibuildupdatepanel3Label1.Text = "Success"
        Catch ex As Exception
            eibuildupdatepanel3Label1.Text = "Failed - " & ex.Message
        End Try
        ' Start runs whether or not the removal succeeded. The button is hidden again because the
        ' rebuilt list has no selection.
        indexserver.Start()
        eibuilremovecatalogbutton1.Visible = False
    End Sub
    ''' <summary>
    ''' Shows or hides the catalog list. When showing it, the handler lists only catalogs that carry
    ''' this site's "&lt;folder&gt;CatRootScope" alias, which are the catalogs created by the two
    ''' add handlers.
    ''' </summary>
    Protected Sub eibuilshowcatalogs_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles eibuilshowcatalogs.Click
        Dim indexserver As New AdminIndexServer
        Try
            If eibuilshowcatalogsLabel1.Visible = True Then
                eibuilshowcatalogsLabel1.Visible = False
                eiradiobuttonlist1.Visible = False
                eibuilremovecatalogbutton1.Visible = False
                eibuilshowcatalogs.Text = "Show Indexed Locations"
            Else
                eibuilshowcatalogsLabel1.Visible = True
                eiradiobuttonlist1.Visible = True
                eibuilshowcatalogs.Text = "Hide Indexed Locations"
                Try
                    eiradiobuttonlist1.Items.Clear()
                    Dim catalogname As String
                    ' This is the site's own catalog name, computed the same way as in
                    ' eibuildaddintranetcatalog_Click. It is needed here only to build the alias
                    ' to look for.
                    catalogname = My.Computer.FileSystem.GetDirectoryInfo(MapPath(".")).Name & "Cat"
                    Dim catalog As String
                    For Each catalog In My.Computer.Registry.LocalMachine.OpenSubKey("SYSTEM\CurrentControlSet\Control\ContentIndex\Catalogs\").GetSubKeyNames
                        Dim catalogadm As CatAdm = indexserver.GetCatalogByName(catalog)
                        Dim rootscope As String = ""
                        Try
                            ' GetScopeByAlias throwing, or the catalog lookup above having failed,
                            ' leaves rootscope empty. The inner catch turns that into "skip this
                            ' catalog" rather than stopping the whole listing.
                            rootscope = catalogadm.GetScopeByAlias(catalogname & "RootScope").ToString
                        Catch
                        End Try
                        If rootscope <> "" Then eiradiobuttonlist1.Items.Add(catalog)
                    Next
                    ' With no matching catalogs, the label says so and the remove button stays
                    ' hidden, since there is nothing to select.
                    If eiradiobuttonlist1.Items.Count = 0 Then
                        eibuilshowcatalogsLabel1.Text = "No Indexed Locations defined"
                        eibuilremovecatalogbutton1.Visible = False
                    Else
                        eibuilshowcatalogsLabel1.Text = "Indexed Locations: "
                    End If
                Catch ex As Exception
                    ' A failure while listing, such as the Catalogs registry key being missing so
                    ' that OpenSubKey returns Nothing, shows the message in the label and leaves
                    ' whatever items were already added.
                    eibuilshowcatalogsLabel1.Text = "Failed - " & ex.Message
                End Try
            End If
        Catch ex As Exception
            ' The service is started only when the outer block fails. A normal show or hide does
            ' not touch the service.
            indexserver.Start()
        End Try
    End Sub
End Class
