Imports System.IO
Imports System.Net
Imports Xunit

Public Class EibodyTests

    ' A setting of the full build's eisettings.ini (values may hold "=").
    Private Shared Function Setting(ByVal name As String) As String
        Dim browser As New Site()
        browser.EnsureBuilt()
        ' Building the site first makes sure eisettings.ini exists. Only the first "name=" prefix
        ' is cut off, so a line "x=a=b" gives "a=b". First throws when no line starts with the
        ' name and "=".
        Return File.ReadAllLines(Path.Combine(Site.Folder, "eisettings.ini")).First(Function(line) line.StartsWith(name & "=")).Substring(name.Length + 1)
    End Function

    ' A fresh folder Eibodytests/<name> under the content root, with the given eilayout.ini lines; answers its eiptsi.
    Private Shared Function ContentFolder(ByVal name As String, ByVal ParamArray layout As String()) As String
        ' Deleting the folder first keeps files from an earlier run out of this test's listing.
        Dim folder As String = Path.Combine(Site.Folder, Setting("defaultrootpath"), "Eibodytests", name)
        If Directory.Exists(folder) Then Directory.Delete(folder, True)
        Directory.CreateDirectory(folder)
        ' With no layout lines, no eilayout.ini is written, and eibody makes one itself for the
        ' empty folder.
        If layout.Length > 0 Then File.WriteAllLines(Path.Combine(folder, "eilayout.ini"), layout)
        ' The answer is relative to the content root, with a forward slash, ready for use as
        ' eiptsi.
        Return "Eibodytests/" & name
    End Function

    Private Shared Function Body(ByVal eitp As String, ByVal eiptsi As String, Optional ByVal more As String = "") As String
        Dim browser As New Site()
        ' Only eiptsi is URL-encoded; "more" is appended as it stands, so it must begin with "&".
        ' Any status other than 200, a redirect included, fails the calling test.
        Assert.Equal(HttpStatusCode.OK, browser.Get("eibody.aspx?eitp=" & eitp & "&eiptsi=" & WebUtility.UrlEncode(eiptsi) & more).StatusCode)
        Return browser.LastPage
    End Function

    <Theory>
    <InlineData("False", "<iframe id='eibodyframe1x' name='eibodyframe1x' src='http://example.org/moved.htm'")>
    <InlineData("True", "window.open(""http://example.org/moved.htm"",""_blank"")")>
    Public Sub RedirectToOpensTheAddressInAFrameOrANewWindow(ByVal newWindow As String, ByVal expected As String)
        ' False must give an inline frame pointing at the address, and True must give a script
        ' that opens it in a new window.
        Dim eiptsi As String = ContentFolder("Redirect" & newWindow, "redirectto=http://example.org/moved.htm", "redirecttonewwindow=" & newWindow)
        Assert.Contains(expected, Body("eibody", eiptsi))
    End Sub

    <Fact>
    Public Sub RedirectToAddressIsEncodedInTheFrameAndTheScript()
        Dim address As String = "redirectto=http://example.org/a'b""c<d"
        ' The address holds a single quote, a double quote and a "<". Inside HTML attributes these
        ' must come out as &#39;, &quot; and &lt;.
        Assert.Contains("src='http://example.org/a&#39;b&quot;c&lt;d'", Body("eibody", ContentFolder("QuotedFrame", address, "redirecttonewwindow=False")))
        Dim page As String = Body("eibody", ContentFolder("QuotedWindow", address, "redirecttonewwindow=True"))
        Assert.Contains("window.open(""http://example.org/a\u0027b\u0022c\u003cd"",""_blank"")", page)
        Assert.Contains("href=""http://example.org/a&#39;b&quot;c&lt;d""", page)
    End Sub

    <Fact>
    Public Sub WebAddressAsLocationIsRedirectedToOnlyOnThisHost()
        Dim browser As New Site()
        Dim here As String = Site.Url & "eierror.aspx"
        ' The Location header is read straight from the Get answer. A full address on this site is
        ' redirected to as it stands.
        Assert.Equal(here, browser.Get("eibody.aspx?eitp=eibody&eiptsi=" & WebUtility.UrlEncode(here)).Headers.Location.OriginalString)
        Dim answer = browser.Get("eibody.aspx?eitp=eibody&eiptsi=" & WebUtility.UrlEncode("http://example.org/moved.htm"))
        ' An address on another host is not followed; the page sends the request to eierror with
        ' accessdenied and the original eitp and eiptsi.
        Assert.StartsWith("/eierror.aspx?error=accessdenied&eitp=eibody&eiptsi=http", answer.Headers.Location.OriginalString)
    End Sub

    ' In a secure area each user has a folder named by their login; eibody calls a user who isn't signed in "Annonymous".
    <Theory>
    <InlineData("Annonymous", True)>
    <InlineData("Annonymousx", False)>
    <InlineData("Someone", False)>
    Public Sub SecureAreaOpensOnlyTheUsersOwnFolder(ByVal owner As String, ByVal allowed As Boolean)
        Dim browser As New Site()
        browser.Admit()
        Dim folder As String = Path.Combine(Site.Folder, Setting("defaultrootpath"), "Staff Area", owner)
        Directory.CreateDirectory(folder)
        File.WriteAllText(Path.Combine(folder, "eilayout.ini"), "filelistoff=1")
        ' Only the exact name "Annonymous" is the not-signed-in user's own folder; "Annonymousx"
        ' shows that a name starting with it is not enough. Allowed means a 200 answer with no
        ' Location header; denied means the opposite on both counts.
        Dim answer = browser.Get("eibody.aspx?eitp=eibody&eiptsi=" & WebUtility.UrlEncode("Staff Area/" & owner))
        Assert.Equal(allowed, answer.StatusCode = HttpStatusCode.OK)
        Assert.Equal(allowed, answer.Headers.Location Is Nothing)
    End Sub

    <Fact>
    Public Sub AreaOptionsAreNotAppliedWithoutTheRightToChangeTheFolder()
        Dim eiptsi As String = ContentFolder("Apply", "filelistoff=1")
        Dim layout As String = Path.Combine(Site.Folder, Setting("defaultrootpath"), eiptsi, "eilayout.ini")
        Dim address As String = "eibody.aspx?eitp=eibodyx&eiptsi=" & WebUtility.UrlEncode(eiptsi)
        Dim browser As New Site()
        browser.Get(address)
        Dim before As String = File.ReadAllText(layout)
        ' Windows' access check can't answer yes here.
        browser.PostBack(address, New Dictionary(Of String, String) From {{"eibardiv4applybutton1", "Apply"}, {"textbox1", "http://example.org/"}})
        ' The post presses Apply with a new value in textbox1, and the layout file must stay
        ' exactly as it was.
        Assert.Equal(before, File.ReadAllText(layout))
    End Sub

    <Fact>
    Public Sub SkinFileWithoutTheBodyKeysLeavesTheSettingsRead()
        Dim eiptsi As String = ContentFolder("Skinless")
        File.WriteAllText(Path.Combine(Site.Folder, Setting("defaultrootpath"), eiptsi, "default.htm"), "<p>welcome</p>")
        ' The default page must still be found when frametransparency in eiskin.ini is given
        ' Nothing for the length of this check.
        Site.WithSetting("eiskin.ini", "frametransparency", Nothing, Sub() Assert.Contains("/" & eiptsi & "/default.htm""", Body("eibody", eiptsi)))
    End Sub

    <Fact>
    Public Sub NoContentTextLeavesOutTheOrderingPrefixWhateverTheOrderingChar()
        Dim eiptsi As String = ContentFolder("2_Ordered", "filelistoff=1")
        Dim text As String = Setting("nocontentpagepretext") & "Eibodytests > Ordered" & Setting("nocontentpageposttext")
        ' With "_" as the ordering char, the folder "2_Ordered" must appear in the path text as
        ' "Ordered".
        Site.WithSetting("eisettings.ini", "orderingchar", "_", Sub() Assert.Contains(text, Body("eibody", eiptsi)))
    End Sub

    <Fact>
    Public Sub DefaultPageIsShownInTheBodyFrame()
        Dim eiptsi As String = ContentFolder("Default")
        File.WriteAllText(Path.Combine(Site.Folder, Setting("defaultrootpath"), eiptsi, "default.htm"), "<p>welcome</p>")
        ' The expected address joins defaultrootpath and eiptsi with no separator, so it matches
        ' only if the setting ends with a slash.
        Assert.Contains("src=""/" & Setting("defaultrootpath") & eiptsi & "/default.htm""", Body("eibody", eiptsi))
    End Sub

    <Fact>
    Public Sub ThumbnailsAreEithumbsLinks()
        Dim eiptsi As String = ContentFolder("Pictures", "thumbson=1")
        ' A one-byte file is enough, because only the link to eithumbs is checked, never the image
        ' itself.
        File.WriteAllBytes(Path.Combine(Site.Folder, Setting("defaultrootpath"), eiptsi, "one.jpg"), New Byte() {0})
        Assert.Contains("href=""eithumbs.aspx?eiimg=/" & Setting("defaultrootpath") & eiptsi & "/one.jpg""", Body("eibody", eiptsi))
    End Sub

    ' An empty folder gets eilayout.ini from eibody itself, and any file takes the file list, whose access check
    ' throws under Mono; a layout with the file list off takes the same no-content path.
    <Fact>
    Public Sub FolderWithNothingToListShowsTheNoContentText()
        Dim eiptsi As String = ContentFolder("Nothing", "filelistoff=1")
        Assert.Contains(Setting("nocontentpagepretext") & "Eibodytests > Nothing" & Setting("nocontentpageposttext"), Body("eibody", eiptsi))
    End Sub

    <Theory>
    <InlineData("Upload", "0")>
    <InlineData("Dropbox", "1")>
    Public Sub UploadPanelShowsInAnUploadFolderOrWhereTheLayoutAsks(ByVal name As String, ByVal showupload As String)
        ' "Upload" with showupload=0 must show the file input because of the folder's name, and
        ' "Dropbox" with showupload=1 must show it because its layout asks for it.
        Dim eiptsi As String = ContentFolder(name, "filelistoff=1", "showupload=" & showupload)
        Assert.Contains("id=""eibodyinput1"" type=""file""", Body("eibody", eiptsi))
    End Sub

    <Fact>
    Public Sub SupportInfoShowsVersionUserAddressesHostsAndBrowser()
        Dim page As String = Body("eisupport", ContentFolder("Support"))
        Assert.Contains("Application Version is: 3.32", page)
        Assert.Contains("Your Username is: ", page)
        ' The expected addresses and host names assume the test and the site run on the same
        ' machine and talk over 127.0.0.1.
        Assert.Contains("Your IP address is: 127.0.0.1", page)
        Assert.Contains("Your Hostname is: " & Dns.GetHostEntry("127.0.0.1").HostName, page)
        Assert.Contains("Your Server's ip address is: 127.0.0.1", page)
        Assert.Contains("Your Server's hostname is: " & Dns.GetHostName(), page)
        Assert.Contains("Your Internet Browser is: ", page)
    End Sub

    <Fact>
    Public Sub ErrorPageShowsTheDescription()
        ' The description goes in through eierrdesc and must come back in upper case, with "&"
        ' HTML-encoded as &amp;.
        Assert.Contains("<span id=""eihelptext1"">DISK FULL &amp; MORE</span>", Body("eierror", ContentFolder("Error"), "&eierrdesc=" & WebUtility.UrlEncode("Disk full & more")))
    End Sub
End Class
