Imports System.IO
Imports System.Net
Imports Xunit

''' <summary>
''' Each test uses a fresh client and calls no build first.
''' </summary>
Public Class SmallPagesTests

    <Theory>
    <InlineData("accessdenied", "Access Denied")>
    <InlineData("licensingnotfinished", "Licensing process not complete")>
    <InlineData("homemenunotexist", "The home directory doesn't exist!")>
    Public Sub ErrorPageShowsTheMessageOfItsCode(ByVal code As String, ByVal message As String)
        Dim browser As New Site()
        Assert.Equal(HttpStatusCode.OK, browser.Get("eierror.aspx?error=" & code).StatusCode)
        Assert.Contains(message, browser.LastPage)
        ' These error codes show no licence box, unlike the nolicense page.
        Assert.DoesNotContain("eilicenseinput1", browser.LastPage)
    End Sub

    <Fact>
    Public Sub ErrorPageShowsTheUncLocationEncoded()
        Dim browser As New Site()
        ' The location holds "&" and a quote, which the page must HTML-encode.
        browser.Get("eierror.aspx?error=notie&loc=" & WebUtility.UrlEncode("\\srv\a&b"""))
        Assert.Contains("UNC Paths are not supported", browser.LastPage)
        Assert.Contains("\\srv\a&amp;b&quot;", browser.LastPage)
    End Sub

    <Fact>
    Public Sub UpdateLicenseStoresTheSerialAndOffersRetry()
        Dim browser As New Site()
        browser.Get("eierror.aspx?error=nolicense")
        Assert.Contains("The Trial period has ended!", browser.LastPage)
        ' The retry button appears only after a serial is posted.
        Assert.DoesNotContain("eiretrybutton1", browser.LastPage)
        browser.PostBack("eierror.aspx?error=nolicense", New Dictionary(Of String, String) From {{"eilicenseinput1", "TYPED-SERIAL-1"}, {"eilicensebutton1", "Update License"}})
        Assert.Contains("id=""eiretrybutton1""", browser.LastPage)
        ' The pages add GetName(MapPath(".")) to the key; here MapPath(".") ends in "/", so that name is empty.
        Assert.Equal("TYPED-SERIAL-1", Site.RegistryValue("SOFTWARE\EasyIntranet", "SerialNumber", "TYPED-SERIAL-1"))
    End Sub

    ' A 320 by 200 bitmap in the site folder, written by hand.
    Private Shared Sub WriteBitmap(ByVal name As String)
        ' Each row is 320 × 3 = 960 bytes of 24-bit pixels. That is a multiple of four, so no row
        ' padding is needed, and the pixel data is 960 × 200 = 192000 bytes.
        Dim width As Integer = 320, height As Integer = 200, row As Integer = width * 3
        Dim bitmap As New MemoryStream()
        Using w As New BinaryWriter(bitmap)
            ' File header: a two-byte signature, the total size 54 + 192000 = 192054, a zero
            ' reserved field, and pixel offset 54 (14 header bytes plus the 40-byte info header).
            ' BinaryWriter writes each Integer as four little-endian bytes, as the format
            ' requires.
            w.Write(New Byte() {66, 77}) : w.Write(54 + row * height) : w.Write(0) : w.Write(54)
            ' Info header: its own size of 40, the width, a positive height (rows stored
            ' bottom-up), one plane and 24 bits per pixel.
            w.Write(40) : w.Write(width) : w.Write(height) : w.Write(CShort(1)) : w.Write(CShort(24))
            ' No compression, the image size, equal horizontal and vertical resolution, and no
            ' palette entries.
            w.Write(0) : w.Write(row * height) : w.Write(2835) : w.Write(2835) : w.Write(0) : w.Write(0)
            ' An upper bound of row × height − 1 gives row × height zero bytes, so the picture is
            ' black.
            w.Write(New Byte(row * height - 1) {})
        End Using
        ' ToArray still works after the Using block has disposed the stream.
        File.WriteAllBytes(Path.Combine(Site.Folder, name), bitmap.ToArray())
    End Sub

    <Fact>
    Public Sub ThumbnailIsAJpegThatFitsTheAskedHeight()
        WriteBitmap("thumbtest.bmp")
        Dim answer = New Site().Client.GetAsync("eithumbs.aspx?eiimg=thumbtest.bmp&eiimgtmbheight=160").Result
        Assert.Equal("image/jpeg", answer.Content.Headers.ContentType.MediaType)
        ' The frame's size from the JPEG's start-of-frame marker.
        Dim jpeg As Byte() = answer.Content.ReadAsByteArrayAsync().Result
        ' Starts after the two-byte start-of-image marker. Each segment is a marker pair followed
        ' by a big-endian length that counts its own two bytes, so each jump is 2 + length.
        Dim at As Integer = 2
        ' Only a baseline start-of-frame marker ends the walk.
        While jpeg(at + 1) <> &HC0
            at += 2 + jpeg(at + 2) * 256 + jpeg(at + 3)
        End While
        ' In that segment the precision byte is followed by the height, then the width. So the
        ' thumbnail must be 100 rows by 160 columns, the 320 × 200 source halved.
        Assert.Equal(100, jpeg(at + 5) * 256 + jpeg(at + 6))
        Assert.Equal(160, jpeg(at + 7) * 256 + jpeg(at + 8))
    End Sub

    <Fact>
    Public Sub ThumbnailWithoutAHeightShowsThePictureInAPage()
        WriteBitmap("thumbpage.bmp")
        Dim browser As New Site()
        Dim answer = browser.Get("eithumbs.aspx?eiimg=thumbpage.bmp")
        Assert.Equal("text/html", answer.Content.Headers.ContentType.MediaType)
        ' Without eiimgtmbheight, the answer is an HTML page with an img pointing at the file.
        Assert.Contains("src=""thumbpage.bmp""", browser.LastPage)
    End Sub

    <Fact>
    Public Sub ThumbnailWithoutAnImageAnswersNoImage()
        Dim answer = New Site().Get("eithumbs.aspx")
        Assert.Equal(HttpStatusCode.OK, answer.StatusCode)
        Assert.NotEqual("image/jpeg", answer.Content.Headers.ContentType.MediaType)
    End Sub

    <Fact>
    Public Sub AuthAnswers401AndClosesTheWindow()
        Dim browser As New Site()
        Assert.Equal(HttpStatusCode.Unauthorized, browser.Get("eiauth.aspx").StatusCode)
        Assert.Contains("window.close();", browser.LastPage)
    End Sub

    <Fact>
    Public Sub UpdaterFetchesTheUpdatePageByFtpAndGoesToIt()
        File.Delete(Path.Combine(Site.Folder, "eiupdate.aspx"))
        ' The file's length before the call, or 0 when it does not yet exist, so the test can
        ' check it grew.
        Dim before As Long = If(File.Exists(Path.Combine(Site.Folder, "updatetemp.ini")), New FileInfo(Path.Combine(Site.Folder, "updatetemp.ini")).Length, 0)
        Dim browser As New Site()
        Dim answer = browser.Get("eiupdater.aspx")
        Assert.Equal(HttpStatusCode.Found, answer.StatusCode)
        ' With eiupdate.aspx deleted, the updater fetches it again and then redirects there.
        Assert.Equal("/eiupdate.aspx", answer.Headers.Location.OriginalString)
        ' The updater adds to updatetemp.ini each time it runs.
        Assert.True(New FileInfo(Path.Combine(Site.Folder, "updatetemp.ini")).Length > before)
        browser.Get("eiupdate.aspx")
        Assert.Contains("update package from the vendor's FTP server", browser.LastPage)
    End Sub
End Class
