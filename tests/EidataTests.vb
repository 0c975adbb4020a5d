Imports System.IO
Imports System.Net
Imports Xunit

Public Class EidataTests
    ''' <summary>
    ''' xUnit builds a new instance for each test, so each test gets its own client, cookies and
    ''' session, and the constructor's folder setup runs again.
    ''' </summary>
    Private ReadOnly browser As New Site()

    ' A folder of the content root with a data.csv; the browser's session admitted by eidefault.aspx's trial check.
    Public Sub New()
        browser.EnsureBuilt()
        Dim folder As String = Path.Combine(Site.Folder, "Intranet_Content", "datatest")
        Directory.CreateDirectory(folder)
        ' An LF-separated CSV with a header line and two data rows.
        File.WriteAllText(Path.Combine(folder, "data.csv"), "id,FName,LName" & vbLf & "7,Ann,Lee" & vbLf & "8,Bob,Ray" & vbLf)
    End Sub

    <Fact>
    Public Sub ListShowsEveryLineOfTheCsv()
        ' Admit runs the licence and trial check in this session; without it the page redirects,
        ' as the last test shows.
        browser.Admit()
        Assert.Equal(HttpStatusCode.OK, browser.Get("eidata.aspx?eitp=eidata&eiptsi=datatest").StatusCode)
        Assert.Contains("7 Ann Lee", browser.LastPage)
        Assert.Contains("8 Bob Ray", browser.LastPage)
    End Sub

    <Fact>
    Public Sub GridLinksEachRowAndItsButtonGoesBackToTheList()
        browser.Admit()
        browser.Get("eidata.aspx?eitp=eidata&eiptsi=datatest&gridview=on")
        Assert.Contains("<a href=""eidefault.aspx?eiptsi=8"" target=""_blank"">8</a>", browser.LastPage)
        Assert.Contains("<a href=""eidefault.aspx?dispdir=true&amp;eiptsi=Ray"" target=""_blank"">Ray</a>", browser.LastPage)
        ' After the first row ends, no cell links the text "id" followed by another cell. So the
        ' CSV header line is not rendered as a linked data row.
        Assert.DoesNotContain(">id</a></td><td", browser.LastPage.Substring(browser.LastPage.IndexOf("</tr>")))
        Dim answer = browser.PostBack("eidata.aspx?eitp=eidata&eiptsi=datatest&gridview=on", New Dictionary(Of String, String) From {{"eidatalistresultslistbutton1", "x"}})
        ' TrimStart accepts the redirect with or without a leading slash.
        Assert.Equal("eidata.aspx?eitp=eidata&eiptsi=datatest", answer.Headers.Location.OriginalString.TrimStart("/"c))
    End Sub

    <Fact>
    Public Sub SessionNotAdmittedGoesToNoLicense()
        ' No Admit call here, so the session has not passed the check.
        Dim answer = browser.Get("eidata.aspx?eitp=eidata&eiptsi=datatest")
        Assert.Equal("/eierror.aspx?error=nolicense", answer.Headers.Location.OriginalString)
    End Sub
End Class
