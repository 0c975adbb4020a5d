Imports System.IO
Imports System.Net
Imports System.Text.RegularExpressions
Imports Xunit

''' <summary>
''' Each test drives the admin page of eibuild.aspx through a fresh Site client and checks what it
''' does to the ini, style, script and image files in Site.Folder. Tests that change those files put
''' them back afterwards.
''' </summary>
Public Class EibuildTests
    ''' <summary>
    ''' The query the admin page needs. Every admin test loads it with Get before its first
    ''' PostBack, because PostBack reuses the hidden fields of the last page.
    ''' </summary>
    Const Admin As String = "eibuild.aspx?eiadmin=true"

    Private Shared Function Label(ByVal browser As Site, ByVal id As String) As String
        ' Returns the decoded text of the span with the given id, or "" when the last page has no
        ' such span, since a failed match yields an empty group. The id goes into the pattern
        ' unescaped, so it must hold no regex metacharacters.
        Return WebUtility.HtmlDecode(Regex.Match(browser.LastPage, "<span id=""" & id & """[^>]*>([^<]*)</span>").Groups(1).Value)
    End Function

    Private Shared Function Box(ByVal browser As Site, ByVal name As String) As String
        ' Matches only a text input whose type and value attributes come before its name
        ' attribute.
        Dim found As Match = Regex.Match(browser.LastPage, "<input type=""text"" value=""([^""]*)""[^>]* name=""" & name & """")
        ' A missing box gives Nothing rather than "", so an equality check against a stored value
        ' fails instead of passing on an empty key.
        Return If(found.Success, WebUtility.HtmlDecode(found.Groups(1).Value), Nothing)
    End Function

    Private Shared Function Setting(ByVal ini As String, ByVal key As String) As String
        ' Reads the first line of the ini file that starts with key and "=". The lazy group and
        ' \r?$ drop a trailing carriage return, so CRLF and LF files both work. A missing key
        ' gives "". Everything after the first "=" is the value: "nocontentpagepretext=<p>Our
        ' own=text" gives "<p>Our own=text".
        Return Regex.Match(File.ReadAllText(Path.Combine(Site.Folder, ini)), "(?m)^" & key & "=(.*?)\r?$").Groups(1).Value
    End Function

    ' A PNG's height, from its header chunk.
    Private Shared Function PngHeight(ByVal name As String) As Integer
        Dim png As Byte() = File.ReadAllBytes(Path.Combine(Site.Folder, "images", name))
        ' After the 8-byte signature come the chunk length and type, then the width at bytes 16–19
        ' and the height at bytes 20–23, big-endian. Only the low two bytes are read, so heights
        ' up to 65535 are covered; bytes 4 and 0 give 1024.
        Return png(22) * 256 + png(23)
    End Function

    <Fact>
    Public Sub FirstRunWritesSettingsStylesScriptsAndStrips()
        ' Deleting the settings, skin and gradient files puts the site into its first-run state.
        ' The two strips are deleted so that their presence afterwards proves they were written
        ' again.
        For Each name In {"eisettings.ini", "eiskin.ini", "eigradients.ini", "eistyle.css", "eijscript.js", "images/bg0.png", "images/bg1.png"}
            File.Delete(Path.Combine(Site.Folder, name))
        Next
        ' A new client with no session. The full build answers with a redirect, which is seen here
        ' because Site does not follow redirects.
        Dim answer = New Site().Get("eibuild.aspx?eifullbuild=true")
        Assert.Equal(HttpStatusCode.Found, answer.StatusCode)
        Assert.Equal("/eidefault.aspx", answer.Headers.Location.OriginalString)
        ' Defaults written into each of the three ini files.
        Assert.Equal("Intranet_Content/", Setting("eisettings.ini", "defaultrootpath"))
        Assert.Equal("#868A8A", Setting("eiskin.ini", "tabcolour"))
        Assert.Equal("images/bg0.png", Setting("eigradients.ini", "bg0imagename"))
        For Each name In {"eistyle.css", "eistyleie6.css", "eijscript.js", "eijscriptie6.js", "eijscriptie6body.js", "eijscriptie6side.js"}
            Assert.True(File.Exists(Path.Combine(Site.Folder, name)), name)
        Next
        Assert.Equal(1024, PngHeight("bg0.png"))
        Assert.Equal(30, PngHeight("bg1.png"))
    End Sub

    <Theory>
    <InlineData("eilinkbutton1", "eibuildtable1", "defaultrootpath", "eisettings.ini")>
    <InlineData("eilinkbutton2", "eibuildtable2", "tabcolour", "eiskin.ini")>
    <InlineData("eilinkbutton3", "eibuildtable3", "bg2imagename", "eigradients.ini")>
    Public Sub AdminShowsAndHidesEachTableWithTheFilesValues(ByVal button As String, ByVal table As String, ByVal key As String, ByVal ini As String)
        Dim browser As New Site()
        ' EnsureBuilt runs the full build only when eisettings.ini is missing.
        browser.EnsureBuilt()
        browser.Get(Admin)
        Assert.DoesNotContain("id=""" & table & """", browser.LastPage)
        browser.PostBack(Admin, New Dictionary(Of String, String) From {{button, "Show"}})
        Assert.Contains("id=""" & table & """", browser.LastPage)
        Assert.Equal(Setting(ini, key), Box(browser, key))
        browser.PostBack(Admin, New Dictionary(Of String, String) From {{button, "Hide"}})
        Assert.DoesNotContain("id=""" & table & """", browser.LastPage)
    End Sub

    <Fact>
    Public Sub SaveWritesTheBoxesUnderTheirKeysAndBuilds()
        Dim browser As New Site()
        browser.EnsureBuilt()
        Dim settings As String = Path.Combine(Site.Folder, "eisettings.ini")
        ' The current value is kept so the end of the test can write it back.
        Dim pretext As String = Setting("eisettings.ini", "nocontentpagepretext")
        ' Gives the pretext a leading tag and an inner "=", so the test proves the save neither
        ' encodes the text nor cuts it at the second "=".
        File.WriteAllText(settings, File.ReadAllText(settings).Replace("nocontentpagepretext=" & pretext, "nocontentpagepretext=<p>Our own=text"))
        browser.Get(Admin)
        ' Showing all three tables puts boxes from each settings file on the page before Save.
        For Each button In {"eilinkbutton1", "eilinkbutton2", "eilinkbutton3"}
            browser.PostBack(Admin, New Dictionary(Of String, String) From {{button, "Show"}})
        Next
        ' Setting headerautosizetologoheight to 0 lets headerheight 91 reach the style sheet, as
        ' the css assertion below checks.
        browser.PostBack(Admin, New Dictionary(Of String, String) From {{"eibuildsubmitbutton1", "Save"}, {"titletext", "Our Intranet"}, {"headerautosizetologoheight", "0"},
            {"headerheight", "91"}, {"defaultfontcolour", "#123456"}, {"defaultfonthoverdecoration", "underline"}, {"bg2colour1", "#ff0000"}})
        Assert.Equal("Success", Label(browser, "eibuildupdatepanel2Label1"))
        Assert.Equal("Our Intranet", Setting("eisettings.ini", "titletext"))
        Assert.Equal("<p>Our own=text", Setting("eisettings.ini", "nocontentpagepretext"))
        Assert.Equal("#123456", Setting("eiskin.ini", "defaultfontcolour"))
        Assert.Equal("underline", Setting("eiskin.ini", "defaultfonthoverdecoration"))
        Assert.Equal("#ff0000", Setting("eigradients.ini", "bg2colour1"))
        ' The save also leaves a backup of the previous settings file.
        Assert.True(File.Exists(Path.Combine(Site.Folder, "eisettings.bak")))
        Dim css As String = File.ReadAllText(Path.Combine(Site.Folder, "eistyle.css"))
        Assert.Contains("#eiheaderdiv1{width:100%; top:0px; left:0px; right:0px; height:91px}", css)
        Assert.Contains("color:#123456;", css)
        ' Writes the original pretext line back. This runs only when every assertion above has
        ' passed.
        File.WriteAllText(settings, File.ReadAllText(settings).Replace("nocontentpagepretext=<p>Our own=text", "nocontentpagepretext=" & pretext))
    End Sub

    <Fact>
    Public Sub BuildRewritesStylesScriptsAndStrips()
        Dim browser As New Site()
        browser.EnsureBuilt()
        ' Deleting the style sheet, the script and one strip lets the Build click prove it writes
        ' them again.
        For Each name In {"eistyle.css", "eijscript.js", "images/bg3.png"}
            File.Delete(Path.Combine(Site.Folder, name))
        Next
        browser.Get(Admin)
        ' The button's own caption changes to report the result.
        Assert.Equal(HttpStatusCode.OK, browser.PostBack(Admin, New Dictionary(Of String, String) From {{"eibuildbuild", "Build"}}).StatusCode)
        Assert.Contains("value=""Build - Ok""", browser.LastPage)
        Assert.True(File.Exists(Path.Combine(Site.Folder, "eistyle.css")))
        Assert.True(File.Exists(Path.Combine(Site.Folder, "eijscript.js")))
        ' The rebuilt strip's pixel height must equal bg3imageheight from eigradients.ini. CInt
        ' fails if that key is missing.
        Assert.Equal(CInt(Setting("eigradients.ini", "bg3imageheight")), PngHeight("bg3.png"))
    End Sub

    <Fact>
    Public Sub BuildKeepsTheOneSettingOfAOneLineFile()
        Dim browser As New Site()
        browser.EnsureBuilt()
        browser.Get(Admin)
        ' WithFile replaces the gradients file with this single line while the steps run. It
        ' writes the original back in a Finally block, even when an assertion fails.
        Site.WithFile("eigradients.ini", "bg2colour1=#00ff00",
            Sub()
                browser.PostBack(Admin, New Dictionary(Of String, String) From {{"eibuildbuild", "Build"}})
                Assert.Equal("#00ff00", Setting("eigradients.ini", "bg2colour1"))
                ' Keys absent from the one-line file come back with their defaults, while the
                ' given key keeps its value.
                Assert.Equal("images/bg2.png", Setting("eigradients.ini", "bg2imagename"))
            End Sub)
    End Sub

    <Fact>
    Public Sub IndexingAddsShowsAndRemovesCatalogs()
        Dim browser As New Site()
        browser.EnsureBuilt()
        ' The catalog name is the last part of the site folder plus "Cat"; a folder ending in
        ' "site" gives "siteCat".
        Dim catalog As String = Path.GetFileName(Site.Folder) & "Cat"
        ' Registry path under HKEY_LOCAL_MACHINE, which RegistryValue maps onto the site's
        ' App_Data registry folder in lower case.
        Dim catalogs As String = "SYSTEM\CurrentControlSet\Control\ContentIndex\Catalogs\"
        browser.Get(Admin)
        browser.PostBack(Admin, New Dictionary(Of String, String) From {{"eirestartindexingservice", "Restart"}})
        Assert.Equal("Success", Label(browser, "eibuildupdatepanel3Label1"))
        browser.PostBack(Admin, New Dictionary(Of String, String) From {{"eibuildaddintranetcatalog", "Add"}})
        Assert.Equal("Success", Label(browser, "eibuildupdatepanel3Label1"))
        ' The scope value is keyed by the content root's full path. RegistryValue waits up to ten
        ' seconds for it to appear.
        Assert.Equal(catalog & "RootScope,,1", Site.RegistryValue(catalogs & catalog & "\Scopes", Site.Folder & "/Intranet_Content/"))
        Assert.Equal("180", Site.RegistryValue(catalogs & catalog, "MaxCharacterization"))
        ' Adding the same catalog a second time is refused with a message starting "Failed - ".
        browser.PostBack(Admin, New Dictionary(Of String, String) From {{"eibuildaddintranetcatalog", "Add"}})
        Assert.StartsWith("Failed - ", Label(browser, "eibuildupdatepanel3Label1"))

        ' Shows the network-location panel that holds the friendly name, share, user and password
        ' boxes.
        browser.PostBack(Admin, New Dictionary(Of String, String) From {{"eibuildenableindexingfornetloc", "Show"}})
        browser.PostBack(Admin, New Dictionary(Of String, String) From {{"eibuildaddothercatalog", "Add"}, {"friendlytextbox", "Shared"},
            {"networksharetextbox", "\\fileserver\docs"}, {"usertextbox", "u1"}, {"passwordtextbox", "p1"}})
        Assert.Equal("Success", Label(browser, "message1"))
        browser.PostBack(Admin, New Dictionary(Of String, String) From {{"eibuilshowcatalogs", "Show"}})
        ' The catalog list shows names in lower case, so "Shared" appears as "shared".
        Assert.Contains("value=""shared""", browser.LastPage)
        ' The first post raises the radio list's change event, as its autopostback script would.
        ' The second post sends the chosen item together with the Remove button.
        browser.PostBack(Admin, New Dictionary(Of String, String) From {{"__EVENTTARGET", "eiradiobuttonlist1_0"}, {"eiradiobuttonlist1", "shared"}})
        browser.PostBack(Admin, New Dictionary(Of String, String) From {{"eiradiobuttonlist1", "shared"}, {"eibuilremovecatalogbutton1", "Remove"}})
        Assert.Equal("Success", Label(browser, "eibuildupdatepanel3Label1"))
        Assert.DoesNotContain("value=""shared""", browser.LastPage)
        ' The intranet catalog added earlier stays listed after the other one is removed.
        Assert.Contains("value=""" & catalog.ToLowerInvariant() & """", browser.LastPage)
    End Sub

    <Theory>
    <InlineData("a", "Friendly Name too Short")>
    <InlineData("a/b", "Friendly Name not valid")>
    Public Sub NetworkCatalogRefusesBadFriendlyNames(ByVal name As String, ByVal message As String)
        Dim browser As New Site()
        browser.EnsureBuilt()
        browser.Get(Admin)
        browser.PostBack(Admin, New Dictionary(Of String, String) From {{"eibuildenableindexingfornetloc", "Show"}})
        browser.PostBack(Admin, New Dictionary(Of String, String) From {{"eibuildaddothercatalog", "Add"}, {"friendlytextbox", name}})
        Assert.Equal(message, Label(browser, "message1"))
    End Sub

    <Fact>
    Public Sub LicenceStoresTheTypedSerialForTheCheck()
        Dim browser As New Site()
        browser.EnsureBuilt()
        browser.Get(Admin)
        browser.PostBack(Admin, New Dictionary(Of String, String) From {{"eilicenseinput1", "BUILD-PAGE-SERIAL"}, {"eilicensebutton1", "Update License"}})
        Assert.Contains("value=""Update License - Ok""", browser.LastPage)
        ' The check reads SerialNumber under HKLM\SOFTWARE\<product>; Mono writes the key out a few seconds later.
        Dim software As String = Path.Combine(Site.Folder, "App_Data", "registry", "LocalMachine", "software")
        Dim stored As Boolean = False
        ' Polls up to 20 times at 500 ms, about ten seconds. Each pass searches every values.xml
        ' under the software key for the serial stored as a string value.
        For attempt As Integer = 1 To 20
            stored = Directory.Exists(software) AndAlso Directory.GetFiles(software, "values.xml", SearchOption.AllDirectories).Any(Function(f) Regex.IsMatch(File.ReadAllText(f), "name=""SerialNumber""\s+type=""string"">BUILD-PAGE-SERIAL<"))
            If stored Then Exit For
            Threading.Thread.Sleep(500)
        Next
        Assert.True(stored)
    End Sub

    <Fact>
    Public Sub UpdateGoesToTheUpdater()
        Dim browser As New Site()
        browser.EnsureBuilt()
        browser.Get(Admin)
        ' The Update click answers with a redirect to the updater, carrying an eiptsi parameter,
        ' rather than with a page.
        Dim answer = browser.PostBack(Admin, New Dictionary(Of String, String) From {{"eibuildupdate", "Update"}})
        Assert.Equal(HttpStatusCode.Found, answer.StatusCode)
        Assert.StartsWith("/eiupdater.aspx?eiptsi=", answer.Headers.Location.OriginalString)
    End Sub

    <Fact>
    Public Sub LockDownAnswersWithTheErrorOfTheMissingWindowsParts()
        Dim browser As New Site()
        browser.EnsureBuilt()
        ' A secure area of the default settings, whose access list the button sets for a Windows account.
        IO.Directory.CreateDirectory(IO.Path.Combine(Site.Folder, "Intranet_Content", "Staff Area"))
        browser.Get(Admin)
        Assert.Equal(HttpStatusCode.OK, browser.PostBack(Admin, New Dictionary(Of String, String) From {{"eibuildlockdownntfsandcopytemplate", "Lock"}}).StatusCode)
        ' The label must hold some message other than Success; any error text is accepted.
        Assert.NotEqual("", Label(browser, "eibuildupdatepanel1Label1"))
        Assert.NotEqual("Success", Label(browser, "eibuildupdatepanel1Label1"))
    End Sub

    <Fact>
    Public Sub LockDownWithTheSettingsFileGoneWritesTheDefaultsFirst()
        Dim browser As New Site()
        browser.EnsureBuilt()
        browser.Get(Admin)
        ' Passing Nothing to WithFile deletes eisettings.ini while the steps run and writes its
        ' saved text back afterwards.
        Site.WithFile("eisettings.ini", Nothing,
            Sub()
                browser.PostBack(Admin, New Dictionary(Of String, String) From {{"eibuildlockdownntfsandcopytemplate", "Lock"}})
                ' The Lock click writes the default settings before using them.
                Assert.Equal("Intranet_Content/", Setting("eisettings.ini", "defaultrootpath"))
                ' Checks that the click does not fail with an index-out-of-range error when the
                ' settings file is missing.
                Assert.DoesNotContain("Index was outside", Label(browser, "eibuildupdatepanel1Label1"))
            End Sub)
    End Sub
End Class
