Imports System.IO
Imports System.Net
Imports System.Text.RegularExpressions
Imports Xunit

Public Class EidefaultTests

    ' Makes a folder (and a file in it) under the site's content root, defaultrootpath in eisettings.ini.
    Private Shared Function Content(ByVal folder As String, Optional ByVal file As String = "page.txt", Optional ByVal body As String = "text") As String
        Dim settings As String = IO.File.ReadAllText(Path.Combine(Site.Folder, "eisettings.ini"))
        ' The pattern has no multiline flag, so (.*) stops at the line end but keeps any carriage
        ' return, which Trim removes. The returned root, e.g. "Intranet_Content/", lets callers
        ' build the expected redirect path. The folder may contain "/" to create nested folders.
        Dim root As String = Regex.Match(settings, "defaultrootpath=(.*)").Groups(1).Value.Trim()
        Dim full As String = Path.Combine(Site.Folder, root, folder)
        Directory.CreateDirectory(full)
        IO.File.WriteAllText(Path.Combine(full, file), body)
        Return root
    End Function

    <Fact>
    Public Sub FirstRunHandsOverToTheFullBuildAndComesBack()
        Dim browser As New Site()
        browser.EnsureBuilt()
        ' A home folder gives the top page something to open once the build is done.
        Content("a~Home")
        File.Delete(Path.Combine(Site.Folder, "eisettings.ini"))
        Dim answer = browser.Get("eidefault.aspx")
        Assert.Equal(HttpStatusCode.Found, answer.StatusCode)
        ' The first request after the settings file is deleted redirects to the full build, with
        ' the flag in upper case.
        Assert.StartsWith("/eibuild.aspx?eifullbuild=TRUE", answer.Headers.Location.OriginalString)
        answer = browser.Get(answer.Headers.Location.OriginalString)
        Assert.Equal("/eidefault.aspx", answer.Headers.Location.OriginalString)
        Assert.True(File.Exists(Path.Combine(Site.Folder, "eisettings.ini")))
        ' Under Mono an abort left over from the first answer broke one of the next few (ThreadStateException).
        For i As Integer = 1 To 6
            Assert.Equal(HttpStatusCode.OK, browser.Get("eidefault.aspx").StatusCode)
        Next
        Assert.Contains("id=""eiiframesf2""", browser.LastPage)
    End Sub

    <Theory>
    <InlineData("0", True)>
    <InlineData("1", False)>
    Public Sub TopPageListsTheContentFoldersLockedOrLeavesThemOut(ByVal dontshowsecureitems As String, ByVal shown As Boolean)
        Dim browser As New Site()
        browser.EnsureBuilt()
        ' The content root gets a "3~Reports" folder, which the top page lists as "Reports"
        ' without its prefix.
        Content("3~Reports")
        ' WithSetting covers only the Get; the assertions below read LastPage after the file is
        ' restored.
        Site.WithSetting("eisettings.ini", "dontshowsecureitems", dontshowsecureitems, Sub() Assert.Equal(HttpStatusCode.OK, browser.Get("eidefault.aspx").StatusCode))
        Assert.Matches("<title>\s*Welcome to the Company Intranet\s*</title>", browser.LastPage)
        Assert.Contains("<img id='eilogo1' src='images/easyintranet.bmp'", browser.LastPage)
        ' The lower frame opens the home folder, with its name's first letter upper-cased and "~"
        ' encoded as %7E.
        Assert.Matches("<iframe id=""eiiframesf2"" name=""eiiframesf2""[^>]* src=""eidefault.aspx\?eitp=eilower&amp;eiptsi=A%7EHome""", browser.LastPage)
        Assert.DoesNotContain(">3~Reports<", browser.LastPage)
        ' With dontshowsecureitems 0 the folder is shown with a padlock; with 1 it is left out.
        Assert.Equal(shown, browser.LastPage.Contains("images/padlock.gif"" alt="""" style=""border-style:none;vertical-align:middle;"" />Reports</a>"))
    End Sub

    <Theory>
    <InlineData("leftframeoff=true", False)>
    <InlineData("1and1=2", True)>
    Public Sub LowerFramesFollowTheFolderLayout(ByVal layout As String, ByVal sideframe As Boolean)
        Dim browser As New Site()
        browser.EnsureBuilt()
        ' The Boolean in the folder name gives "4~LayoutTrue" or "4~LayoutFalse", so each case has
        ' its own folder. "1and1=2" is an eilayout.ini line without leftframeoff, so the side
        ' frame stays.
        Content("4~Layout" & sideframe, "eilayout.ini", layout)
        Assert.Equal(HttpStatusCode.OK, browser.Get("eidefault.aspx?eitp=eilower&eiptsi=4~Layout" & sideframe).StatusCode)
        If sideframe Then
            ' With the side frame, 20% of the width goes to eiside and the body takes the
            ' remaining 80%.
            Assert.Contains("name=""eilowersideframe1"" frameborder=""0"" style=""width:20%;"" src=""eidefault.aspx?eitp=eiside&amp;eiptsi=4%7ELayoutTrue""", browser.LastPage)
            Assert.Contains("style=""width:80%;left:20%;"" src=""eibody.aspx?eitp=eibodyx&amp;eiptsi=4%7ELayoutTrue""", browser.LastPage)
        Else
            ' Without the side frame, the body fills the whole width and gets leftoff=true.
            Assert.Contains("style=""width:100%;left:0%;"" src=""eibody.aspx?eitp=eibodyx&amp;eiptsi=4%7ELayoutFalse&amp;leftoff=true""", browser.LastPage)
        End If
    End Sub

    <Fact>
    Public Sub SideShowsTheDateThePathAndATreeThatLoadsOnDemand()
        Dim browser As New Site()
        browser.EnsureBuilt()
        ' Creates three nested levels, so the tree shows Child but not Grandchild until that node
        ' is expanded.
        Content("5~Tree/Child/Grandchild")
        Const address As String = "eidefault.aspx?eitp=eiside&eiptsi=5~Tree"
        browser.Get(address)
        Assert.Matches("<a id=""eitimedate2"">[^<]*" & Date.Now.Year, browser.LastPage)
        Assert.Contains("href=""eibody.aspx?eitp=eibodyx&amp;eiptsi=5%7ETree"" target=""eilowerbodyframe1"">Tree</a>", browser.LastPage)
        Assert.Contains(">Child</a>", browser.LastPage)
        Assert.DoesNotContain("Grandchild", browser.LastPage)
        ' What the tree's script sends when the node is expanded.
        browser.PostBack(address, New Dictionary(Of String, String) From {{"__CALLBACKID", "eisidetreeview1"}, {"__CALLBACKPARAM", "0|Child||x|eilowerbodyframe1"}})
        ' The callback answer holds the grandchild node.
        Assert.Contains(">Grandchild</a>", browser.LastPage)
    End Sub

    <Fact>
    Public Sub FileUnderTheContentRootRedirectsToTheFile()
        Dim browser As New Site()
        browser.EnsureBuilt()
        Dim root As String = Content("6~Docs", "readme.txt", "read me")
        Dim answer = browser.Get("eidefault.aspx?eiptsi=6~Docs/readme.txt")
        Assert.Equal(HttpStatusCode.Found, answer.StatusCode)
        ' The redirect path is "/" plus the content root plus the folder and file, e.g.
        ' "/Intranet_Content/6~Docs/readme.txt".
        Assert.Equal("/" & root & "6~Docs/readme.txt", answer.Headers.Location.OriginalString)
        ' Fetched with the client directly, so LastPage still holds the redirect answer. The
        ' file's own text proves the location serves the file.
        Assert.Equal("read me", browser.Client.GetStringAsync(answer.Headers.Location.OriginalString).Result)
    End Sub

    <Fact>
    Public Sub FileWithAPercentSignInItsNameRedirectsToTheFile()
        Dim browser As New Site()
        browser.EnsureBuilt()
        Dim root As String = Content("6~Docs", "50%.txt")
        ' UrlEncode turns "%" into "%25", so after the server decodes the query once the name
        ' arrives as "50%.txt", and the redirect keeps the literal "%".
        Dim answer = browser.Get("eidefault.aspx?eiptsi=" & WebUtility.UrlEncode("6~Docs/50%.txt"))
        Assert.Equal("/" & root & "6~Docs/50%.txt", answer.Headers.Location.OriginalString)
    End Sub

    <Fact>
    Public Sub SideLabelLeavesOutTheOrderingPrefixWhateverTheOrderingChar()
        Dim browser As New Site()
        browser.EnsureBuilt()
        Content("5_Ordered")
        ' With orderingchar set to "_", the folder "5_Ordered" is labelled "Ordered".
        Site.WithSetting("eisettings.ini", "orderingchar", "_", Sub() browser.Get("eidefault.aspx?eitp=eiside&eiptsi=5_Ordered"))
        Assert.Contains("target=""eilowerbodyframe1"">Ordered</a>", browser.LastPage)
    End Sub

    <Theory>
    <InlineData("eidefault", "..x")>
    <InlineData("eilower", "x/.y")>
    <InlineData("eiside", "x./y")>
    <InlineData("eiside", "x%2F..%2Fy")>
    Public Sub DotsInThePathAreDenied(ByVal page As String, ByVal eiptsi As String)
        Dim browser As New Site()
        browser.EnsureBuilt()
        Dim answer = browser.Get("eidefault.aspx?eitp=" & page & "&eiptsi=" & eiptsi)
        Assert.Equal(HttpStatusCode.Found, answer.StatusCode)
        Assert.StartsWith("/eierror.aspx?error=accessdenied&eitp=" & page & "&eiptsi=", answer.Headers.Location.OriginalString)
    End Sub

    <Fact>
    Public Sub TrialServesThePagesWhateverSerialIsTyped()
        Dim browser As New Site()
        browser.EnsureBuilt()
        browser.Get("eierror.aspx?error=nolicense")
        ' Any serial typed on the nolicense page lets this session past the trial check.
        browser.PostBack("eierror.aspx?error=nolicense", New Dictionary(Of String, String) From {{"eilicenseinput1", "ANY-TYPED-SERIAL"}, {"eilicensebutton1", "Update License"}})
        Assert.Equal(HttpStatusCode.OK, browser.Get("eidefault.aspx?eitp=eilower").StatusCode)
        Assert.Contains("id=""eilowerbodyframe1""", browser.LastPage)
    End Sub
End Class
