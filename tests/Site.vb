' Drives the served site over HTTP: EI_URL is its address, EI_SITE its folder (see scripts/test.sh).
Imports System.IO
Imports System.Net
Imports System.Net.Http
Imports System.Text.RegularExpressions
Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class Site
    Public Shared ReadOnly Url As String = If(Environment.GetEnvironmentVariable("EI_URL"), "http://127.0.0.1:8080/")
    Public Shared ReadOnly Folder As String = If(Environment.GetEnvironmentVariable("EI_SITE"), Path.GetFullPath("../site"))

    ' One browser: its own cookies (so its own session), redirects not followed.
    Public ReadOnly Client As New HttpClient(New HttpClientHandler With {.AllowAutoRedirect = False, .CookieContainer = New CookieContainer()}) With {.BaseAddress = New Uri(Url), .Timeout = TimeSpan.FromMinutes(2)}
    Public LastPage As String = ""

    Public Function [Get](ByVal address As String) As HttpResponseMessage
        Dim answer As HttpResponseMessage = Client.GetAsync(address).Result
        LastPage = answer.Content.ReadAsStringAsync().Result
        Return answer
    End Function

    ' Posts the last page's form back with its hidden fields, the given fields and the pressed button.
    Public Function PostBack(ByVal address As String, ByVal fields As IDictionary(Of String, String)) As HttpResponseMessage
        Dim form As New Dictionary(Of String, String)
        For Each hidden As Match In Regex.Matches(LastPage, "<input type=""hidden"" name=""([^""]+)"" id=""[^""]*"" value=""([^""]*)""")
            form(hidden.Groups(1).Value) = WebUtility.HtmlDecode(hidden.Groups(2).Value)
        Next
        For Each field In fields
            form(field.Key) = field.Value
        Next
        Dim answer As HttpResponseMessage = Client.PostAsync(address, New FormUrlEncodedContent(form)).Result
        LastPage = answer.Content.ReadAsStringAsync().Result
        Return answer
    End Function

    ' The settings files that eibuild.aspx?eifullbuild=true writes on a first run.
    Public Sub EnsureBuilt()
        If Not File.Exists(Path.Combine(Folder, "eisettings.ini")) Then [Get]("eibuild.aspx?eifullbuild=true")
    End Sub

    ' The top page starts a new session; the frame it loads runs the licence and trial check in it.
    Public Sub Admit()
        EnsureBuilt()
        [Get]("eidefault.aspx")
        [Get](WebUtility.HtmlDecode(Regex.Match(LastPage, "id=""eiiframesf2""[^>]* src=""([^""]+)""").Groups(1).Value))
    End Sub

    ' Runs the steps with a file of the site folder holding the given text, or gone where text is Nothing, then puts it back.
    Public Shared Sub WithFile(ByVal name As String, ByVal text As String, ByVal steps As Action)
        Dim changed As String = Path.Combine(Folder, name)
        Dim saved As String = File.ReadAllText(changed)
        If text Is Nothing Then File.Delete(changed) Else File.WriteAllText(changed, text)
        Try
            steps()
        Finally
            File.WriteAllText(changed, saved)
        End Try
    End Sub

    ' Runs the steps with one line of a settings file in the site folder changed, or left out where value is Nothing.
    Public Shared Sub WithSetting(ByVal ini As String, ByVal key As String, ByVal value As String, ByVal steps As Action)
        Dim lines = File.ReadAllLines(Path.Combine(Folder, ini)).Where(Function(line) Not line.StartsWith(key & "=")).Concat(If(value Is Nothing, {}, {key & "=" & value}))
        WithFile(ini, String.Join(vbCrLf, lines), steps)
    End Sub

    ' A value that the site keeps under HKEY_LOCAL_MACHINE in Mono's registry folder (key names in lower case).
    ' Mono writes a changed key out a few seconds after the change, so this waits up to ten seconds for it.
    Public Shared Function RegistryValue(ByVal key As String, ByVal name As String, Optional ByVal expected As String = Nothing) As String
        Dim values As String = Path.Combine(Folder, "App_Data", "registry", "LocalMachine", key.ToLowerInvariant().Replace("\", "/"), "values.xml")
        Dim value As String = Nothing
        For attempt As Integer = 1 To 20
            Dim found As Match = If(File.Exists(values), Regex.Match(File.ReadAllText(values), "<value name=""" & Regex.Escape(name) & """[^>]*>([^<]*)</value>"), Match.Empty)
            value = If(found.Success, WebUtility.HtmlDecode(found.Groups(1).Value), Nothing)
            If value IsNot Nothing AndAlso (expected Is Nothing OrElse value = expected) Then Exit For
            Threading.Thread.Sleep(500)
        Next
        Return value
    End Function
End Class
