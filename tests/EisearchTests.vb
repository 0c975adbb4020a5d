Imports System.IO
Imports System.Net
Imports Xunit

Public Class EisearchTests

    <Fact>
    Public Sub SearchPageReadsItsSettingsAndStopsAtTheAccessCheck()
        Dim browser As New Site()
        browser.EnsureBuilt()
        Directory.CreateDirectory(Path.Combine(Site.Folder, "Intranet_Content", "a~Home"))
        ' The settings file begins with a "[Standard]" line, which once sent the page to xeibuild.aspx.
        Assert.Equal(HttpStatusCode.InternalServerError, browser.Get("eisearch.aspx").StatusCode)
        ' Windows access lists don't exist under Mono: the page's own access check throws.
        Assert.Contains("GetAccessControl", browser.LastPage)
        Assert.Contains("eisearch.caniaccessfile", browser.LastPage)
    End Sub

    <Fact>
    Public Sub SkinFileWithoutTheListColoursLeavesTheSettingsRead()
        Dim browser As New Site()
        browser.EnsureBuilt()
        Directory.CreateDirectory(Path.Combine(Site.Folder, "Intranet_Content", "a~Home"))
        Site.WithSetting("eiskin.ini", "filelistbackcolour1", Nothing, Sub() browser.Get("eisearch.aspx"))
        Assert.Contains("eisearch.caniaccessfile", browser.LastPage)
    End Sub
End Class
