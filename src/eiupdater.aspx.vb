Imports System.Net
Imports System.IO


Partial Public Class eiupdater
    Inherits System.Web.UI.Page
    Dim ftpresponse As String
    Dim eifiles() As String
    Dim eifilesval() As String
#Region "Page Events"

    Protected Sub Page_PreInit(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.PreInit

        ' The True argument appends, so each request adds another "temp" to updatetemp.ini instead
        ' of replacing its text.
        My.Computer.FileSystem.WriteAllText(MapPath(("updatetemp.ini")), "temp", True)
        Try
            Dim ftpsvr, ftpusername, ftppwd As String
            ftpsvr = "ftp://vendor.example"
            ftpusername = "updater"
            ftppwd = "FTP_PASSWORD_PLACEHOLDER"
            ' ftp download filename (ftppath), filename on local server, ftpsvr, ftpusername, ftppwd)
            If My.Computer.FileSystem.FileExists(MapPath("eidefault.aspx.vb")) = True Then

            Else
                ' The download and redirect happen only while eidefault.aspx.vb is absent; once
                ' that file exists, PreInit does nothing more.
                ftpdl("/eiupdate.aspx", MapPath("eiupdate.aspx"), ftpsvr, ftpusername, ftppwd)
                Threading.Thread.Sleep(3000)
                Response.Redirect("eiupdate.aspx")
            End If


        Catch ex As Exception
            ' The False argument overwrites, so updater.log holds only the latest message,
            ' including one that ftpdl has already logged and rethrown.
            My.Computer.FileSystem.WriteAllText(MapPath(("updater.log")), ex.Message, False)

        End Try

    End Sub
    Protected Sub ftpdl(ByVal eiftpfilepath As String, ByVal eifilename As String, ByVal eiftpsvr As String, ByVal eiusername As String, ByVal eipassword As String)

        Try


            ' Get the object used to communicate with the server.
            Dim request As FtpWebRequest = WebRequest.Create(eiftpsvr & eiftpfilepath)
            request.KeepAlive = False
            ' Binary mode copies the file byte for byte, with no line-ending translation.
            request.UseBinary = True
            request.Credentials = New NetworkCredential(eiusername, eipassword)

            ' Download a file.
            request.Method = WebRequestMethods.Ftp.DownloadFile

            ' Get the ftpwebresponse.
            Using ftpresponse As FtpWebResponse = request.GetResponse()
                Using responseStream As Stream = ftpresponse.GetResponseStream()
                    ' Store the file.
                    Using fs As New FileStream(eifilename, FileMode.Create)
                        ' FileMode.Create empties any existing local file first. Read fills up to
                        ' 2048 bytes per pass and returns 0 at end of stream; the last Write of 0
                        ' bytes adds nothing, and the loop then ends.
                        Dim buffer As Byte() = New Byte(2048 - 1) {}
                        Dim nRecvd As Integer = 0
                        Do
                            nRecvd = responseStream.Read(buffer, 0, buffer.Length)
                            fs.Write(buffer, 0, nRecvd)
                        Loop While nRecvd <> 0
                        responseStream.Close()
                        fs.Flush()
                        fs.Close()
                    End Using
                    responseStream.Close()
                End Using
                ftpresponse.Close()
            End Using
        Catch ex As Exception
            My.Computer.FileSystem.WriteAllText(MapPath(("updaterdl.log")), ex.Message, False)
            ' Rethrowing makes Page_PreInit skip its pause and redirect after a failed download.
            Throw

        End Try

    End Sub

#End Region


End Class
