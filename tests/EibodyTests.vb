Imports System.IO
Imports System.Net
Imports Xunit

Public Class EibodyTests

    ' A setting of the full build's eisettings.ini (values may hold "=").
    Private Shared Function Setting(ByVal name As String) As String
        Dim browser As New Site()
        browser.EnsureBuilt()
        Return File.ReadAllLines(Path.Combine(Site.Folder, "eisettings.ini")).First(Function(line) line.StartsWith(name & "=")).Substring(name.Length + 1)
    End Function

    ' A fresh folder Eibodytests/<name> under the content root, with the given eilayout.ini lines; answers its eiptsi.
    Private Shared Function ContentFolder(ByVal name As String, ByVal ParamArray layout As String()) As String
        Dim folder As String = Path.Combine(Site.Folder, Setting("defaultrootpath"), "Eibodytests", name)
        If Directory.Exists(folder) Then Directory.Delete(folder, True)
        Directory.CreateDirectory(folder)
        If layout.Length > 0 Then File.WriteAllLines(Path.Combine(folder, "eilayout.ini"), layout)
        Return "Eibodytests/" & name
    End Function

    Private Shared Function Body(ByVal eitp As String, ByVal eiptsi As String, Optional ByVal more As String = "") As String
        Dim browser As New Site()
        Assert.Equal(HttpStatusCode.OK, browser.Get("eibody.aspx?eitp=" & eitp & "&eiptsi=" & WebUtility.UrlEncode(eiptsi) & more).StatusCode)
        Return browser.LastPage
    End Function

    <Theory>
    <InlineData("False", "<iframe id='eibodyframe1x' name='eibodyframe1x' src='http://example.org/moved.htm'")>
    <InlineData("True", "window.open(""http://example.org/moved.htm"",""_blank"")")>
    Public Sub RedirectToOpensTheAddressInAFrameOrANewWindow(ByVal newWindow As String, ByVal expected As String)
        Dim eiptsi As String = ContentFolder("Redirect" & newWindow, "redirectto=http://example.org/moved.htm", "redirecttonewwindow=" & newWindow)
        Assert.Contains(expected, Body("eibody", eiptsi))
    End Sub

    <Fact>
    Public Sub DefaultPageIsShownInTheBodyFrame()
        Dim eiptsi As String = ContentFolder("Default")
        File.WriteAllText(Path.Combine(Site.Folder, Setting("defaultrootpath"), eiptsi, "default.htm"), "<p>welcome</p>")
        Assert.Contains("src=""/" & Setting("defaultrootpath") & eiptsi & "/default.htm""", Body("eibody", eiptsi))
    End Sub

    <Fact>
    Public Sub ThumbnailsAreEithumbsLinks()
        Dim eiptsi As String = ContentFolder("Pictures", "thumbson=1")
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
        Dim eiptsi As String = ContentFolder(name, "filelistoff=1", "showupload=" & showupload)
        Assert.Contains("id=""eibodyinput1"" type=""file""", Body("eibody", eiptsi))
    End Sub

    <Fact>
    Public Sub SupportInfoShowsVersionUserAddressesHostsAndBrowser()
        Dim page As String = Body("eisupport", ContentFolder("Support"))
        Assert.Contains("Application Version is: 3.32", page)
        Assert.Contains("Your Username is: ", page)
        Assert.Contains("Your IP address is: 127.0.0.1", page)
        Assert.Contains("Your Hostname is: " & Dns.GetHostEntry("127.0.0.1").HostName, page)
        Assert.Contains("Your Server's ip address is: 127.0.0.1", page)
        Assert.Contains("Your Server's hostname is: " & Dns.GetHostName(), page)
        Assert.Contains("Your Internet Browser is: ", page)
    End Sub

    <Fact>
    Public Sub ErrorPageShowsTheDescription()
        Assert.Contains("<span id=""eihelptext1"">DISK FULL &amp; MORE</span>", Body("eierror", ContentFolder("Error"), "&eierrdesc=" & WebUtility.UrlEncode("Disk full & more")))
    End Sub
End Class
