Imports System.IO
Imports Microsoft.VisualBasic
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Drawing.Color
Imports System.Drawing

Partial Public Class eibuild
    Inherits System.Web.UI.Page


    ''' <summary>
    ''' Makes sure each of the three settings files beside this page holds every known key. For each
    ''' file it reads the lines and looks up each known key. It shows the stored value in the
    ''' matching text box, fills in a default where the value is empty or missing, and rewrites the
    ''' file with just those keys. The fields eisettings, eisettingvar and eisettingval are shared
    ''' by all three files, so each file's parse has to finish before its keys are looked up.
    ''' </summary>
    Private Sub eierrorchecksettingsfiles()

        ' The whole lookup scheme rests on this line. Array.BinarySearch returns a negative number
        ' when a key is absent. Indexing eisettingval with that number throws, and Resume Next
        ' skips the statement. So a missing key leaves the variable and its text box as they were,
        ' and the default test that follows takes over. With this line removed, or replaced by
        ' Try/Catch around the method, the first absent key would end the method. It also hides
        ' failed copies; a failed read or write of a settings file ends the method with its error
        ' (label 90), so a file that could not be read is not rewritten with defaults.
        On Error Resume Next

        ' Server.MapPath and the MapPath(".") form used in the next test both resolve against the
        ' folder of this page, so they name the same file. Creating the file before the read lets
        ' a first run take the same parse and rewrite path as every later run. If this write
        ' fails, the error is passed over, the next test finds no file, and the parse is skipped.
        If My.Computer.FileSystem.FileExists(Server.MapPath("eisettings.ini")) = False Then
            ' Neither seed line is a real key, so every setting below gets its default, and the
            ' rewrite drops both seed lines.
            File.WriteAllText(Server.MapPath("eisettings.ini"), "1and1=2" + vbCrLf + "2and2=4")
        End If

        ' When this test fails, for example because creation above failed, nothing is parsed and
        ' the arrays keep whatever they held on entry. The lookups below then either match against
        ' that old content or fail and leave each setting as it was. The file is still written at
        ' the end of this section.
        If My.Computer.FileSystem.FileExists(MapPath(".") + "\eisettings.ini") Then

            ' If this read fails, the files are left as they are and the error goes to the caller.
            Err.Clear()
            ' ReadAllLines returns one string per line with the line breaks removed. A file that
            ' ends in a line break, as every file this method writes does, yields no empty last
            ' entry. The lines replace whatever eisettings held before.
            eisettings = System.IO.File.ReadAllLines(MapPath(".") + "\eisettings.ini")
            ' The Err.Clear just before the read makes this test see only a failure of
            ' ReadAllLines. Without it, an error passed over earlier, such as a failed seed write,
            ' would also send control to label 90 and end the method.
            If Err.Number <> 0 Then GoTo 90
            ' The lookups below are binary searches, so the keys must be in order. Each line
            ' starts with its key, so sorting the whole lines puts the keys in eisettingvar in
            ' sorted order as well. Keys are matched exactly, case and spaces included.
            ' "TitleText=x" or "titletext = x" does not match "titletext", and that setting falls
            ' back to its default.
            Array.Sort(eisettings)

            ' An empty file gives -1 here and is not parsed at all; the arrays then still hold
            ' what they held before this point.
            If UBound(eisettings) <> -1 Then

                ' ReDim without Preserve clears both arrays. The two arrays share indices, so
                ' eisettingval(i) is the value for key eisettingvar(i).
                ReDim eisettingvar(UBound(eisettings))
                ' Both arrays take the upper bound of the line array. A file of 30 lines gives
                ' indexes 0 to 29 in all three, and slot eix of each array is filled from line eix
                ' of the sorted lines.
                ReDim eisettingval(UBound(eisettings))
                ' After each Split, tempsplit has one more item than the line has = signs: "a=b=c"
                ' gives three items, and "[Standard]" gives one.
                Dim tempsplit() As String
                ' eix is also the counter of every join loop further down and of the parse loops
                ' for the other two files. Each of those loops sets it from its own start value,
                ' so no earlier value carries over.
                For eix = LBound(eisettings) To UBound(eisettings)

                    ' Split runs on every line, but only lines with = use the result. For
                    ' "menulevels=2" it gives "menulevels" and "2". For "homemenuitem=" it gives
                    ' "homemenuitem" and an empty string, so that key is present with an empty
                    ' value.
                    tempsplit = eisettings(eix).Split("=")

                    ' Lines without "=", such as the "[Standard]" header written below or a blank
                    ' line, leave their slots in both arrays Nothing.
                    If eisettings(eix).Contains("=") Then
                        ' Only the first "=" separates key from value. For "titletext=a=b" the
                        ' split gives "titletext", "a", "b". The value starts as "a" and the loop
                        ' below rejoins it to "a=b". The default nocontentpagepretext holds "="
                        ' inside its style attribute and needs this rejoin to be read back whole.
                        eisettingvar(eix) = tempsplit(0)
                        ' tempsplit(1) always exists here because the line has at least one =.
                        ' Nothing is trimmed, so "titletext= Home" stores " Home" with its leading
                        ' space, shows it in the box and writes it back unchanged.
                        eisettingval(eix) = tempsplit(1)
                        ' A Split result starts at index 0, so this loop starts at index 2. With a
                        ' single = sign, UBound is 1 and the body never runs, which leaves the
                        ' value as tempsplit(1).
                        For eiy = LBound(tempsplit) + 2 To UBound(tempsplit)            'Allow the = sign to be part of the setting
                            ' Each extra piece is joined back with the = that Split took out, so
                            ' the stored value is exactly the text after the first = of the line.
                            eisettingval(eix) = eisettingval(eix) + "=" + tempsplit(eiy)
                        Next eiy
                    End If

                Next eix

            End If
        End If

        ' The file is rebuilt from scratch. Only the keys handled below are written, so any other
        ' line in the file is gone after this call. The "[Standard]" header has no "=" and is
        ' ignored when the file is read back. Because lines are sorted on reading, the order they
        ' are written in does not matter.
        eiwritefilecontents = "[Standard]" + vbCrLf

        ' Every scalar setting follows this pattern. Take the stored value if the key exists, show
        ' the stored value (not the default) in the text box, then put in the default if the value
        ' is still empty. A key that is present but empty therefore shows an empty box while the
        ' file gets the default. When the key is missing, both the variable and the box keep
        ' whatever they held before this call. A variable that was never assigned is Nothing, and
        ' Nothing = "" is True in Visual Basic, so it gets the default too. If a key appears
        ' twice, BinarySearch finds one of the copies, with no fixed choice, and only that one is
        ' written back.
        If eisettingval(Array.BinarySearch(eisettingvar, "defaultrootpath")) IsNot Nothing Then eidefaultrootpath = eisettingval(Array.BinarySearch(eisettingvar, "defaultrootpath"))
        ' This line repeats the search the line above made. The arrays do not change between the
        ' two, so both find the same index, or both fail for a missing key. Each setting below
        ' makes up to three such searches.
        defaultrootpath.Text = eisettingval(Array.BinarySearch(eisettingvar, "defaultrootpath"))
        ' This default ends in a slash, while the uncshare default further down names the same
        ' folder without one. Each value is written back exactly as held, and nothing adds or
        ' removes the slash.
        If eidefaultrootpath = "" Then eidefaultrootpath = "Intranet_Content/"
        ' Each scalar line is written as key, =, value and CRLF, which the parse above reads back
        ' as the same key and value. If the file is not changed between calls, the next call finds
        ' every key written here and reads back what was written. A default is then applied again
        ' only after a value has been emptied or, for the settings tested against 0, set to 0.
        eiwritefilecontents = eiwritefilecontents + "defaultrootpath=" + eidefaultrootpath + vbCrLf

        ' List settings follow the same pattern. Split never returns Nothing, so this test passes
        ' whenever the key exists; a missing key fails on the index instead and is skipped. An
        ' empty value splits into one empty item, which the next test catches. Items are split
        ' only on commas and are not trimmed. "old, backup" gives "old" and " backup", and the
        ' space is written back unchanged.
        If eisettingval(Array.BinarySearch(eisettingvar, "directoriestoignore")).Split(",") IsNot Nothing Then eidirectoriestoignore = eisettingval(Array.BinarySearch(eisettingvar, "directoriestoignore")).Split(",")
        ' The box receives the raw comma-separated text, not the split list, so a stored
        ' "old,backup" appears in the box exactly as it stands in the file.
        directoriestoignore.Text = eisettingval(Array.BinarySearch(eisettingvar, "directoriestoignore"))
        ' Only the first item is tested. So a value that starts with a comma, for example ",old",
        ' is replaced entirely by the default list.
        If eidirectoriestoignore(0) = "" Then eidirectoriestoignore = "_vti_cnf,body,old,backup,default_files,unavailable".Split(",")
        ' Only the key and = go out here. The join loop appends the items, and the line break
        ' follows after the loop.
        eiwritefilecontents = eiwritefilecontents + "directoriestoignore="
        ' Joins the items with commas and no trailing comma: "a", "b", "c" becomes "a,b,c", and a
        ' single item is written with no comma at all.
        For eix = 0 To UBound(eidirectoriestoignore)
            ' With the six-item default, UBound is 5: items 0 to 4 are followed by a comma and
            ' item 5 is not, which gives the same text as the default string. A one-item list has
            ' UBound 0 and takes the else branch at once.
            If eix <> UBound(eidirectoriestoignore) Then
                ' No item can hold a comma of its own, because the split removed every comma, so
                ' the commas written here are the only separators on the line.
                eiwritefilecontents = eiwritefilecontents + eidirectoriestoignore(eix) + ","
            Else
                eiwritefilecontents = eiwritefilecontents + eidirectoriestoignore(eix)
            End If
        Next eix
        ' The line break keeps the next key on its own line. Without it, the next key would be
        ' read back as part of this list's last item.
        eiwritefilecontents = eiwritefilecontents + vbCrLf


        If eisettingval(Array.BinarySearch(eisettingvar, "dontshowsecureitems")) IsNot Nothing Then eidontshowsecureitems = eisettingval(Array.BinarySearch(eisettingvar, "dontshowsecureitems"))
        dontshowsecureitems.Text = eisettingval(Array.BinarySearch(eisettingvar, "dontshowsecureitems"))
        ' The default is the text "0". Once it has been written, the next call reads "0" back as a
        ' present, non-empty value and keeps it.
        If eidontshowsecureitems = "" Then eidontshowsecureitems = "0"
        eiwritefilecontents = eiwritefilecontents + "dontshowsecureitems=" + eidontshowsecureitems + vbCrLf

        ' Items are stored as given and are neither sorted nor de-duplicated, so the list is
        ' written back in the order the file held it.
        If eisettingval(Array.BinarySearch(eisettingvar, "filestoignore")).Split(",") IsNot Nothing Then eifilestoignore = eisettingval(Array.BinarySearch(eisettingvar, "filestoignore")).Split(",")
        filestoignore.Text = eisettingval(Array.BinarySearch(eisettingvar, "filestoignore"))
        ' The default names eisettings.ini and eilayout.ini but neither eiskin.ini nor
        ' eigradients.ini, which this method also writes. The item "_vti_cnf." keeps its trailing
        ' dot, because items are written exactly as split.
        If eifilestoignore(0) = "" Then eifilestoignore = "thumbs.db,eistyle.css,eisettings.ini,_vti_cnf.,eilayout.ini".Split(",")
        eiwritefilecontents = eiwritefilecontents + "filestoignore="
        ' This is the same join as for directoriestoignore. The five-item default comes out with
        ' four commas and no trailing one.
        For eix = 0 To UBound(eifilestoignore)
            If eix <> UBound(eifilestoignore) Then
                eiwritefilecontents = eiwritefilecontents + eifilestoignore(eix) + ","
            Else
                eiwritefilecontents = eiwritefilecontents + eifilestoignore(eix)
            End If
        Next eix
        eiwritefilecontents = eiwritefilecontents + vbCrLf

        ' A value that ends in a comma, such as "pdf,", splits into "pdf" and an empty item. Only
        ' item 0 is tested, so the empty item is kept and the line is written back as "pdf,".
        If eisettingval(Array.BinarySearch(eisettingvar, "filestoincludeinsearchoptions")).Split(",") IsNot Nothing Then eifilestoincludeinsearchoptions = eisettingval(Array.BinarySearch(eisettingvar, "filestoincludeinsearchoptions")).Split(",")
        filestoincludeinsearchoptions.Text = eisettingval(Array.BinarySearch(eisettingvar, "filestoincludeinsearchoptions"))
        ' This default has twenty items. The uploadablefiles default further down is this same
        ' list without htm, html and the xml that follows them.
        If eifilestoincludeinsearchoptions(0) = "" Then eifilestoincludeinsearchoptions = "pdf,xls,xlsx,doc,docx,htm,html,xml,txt,rtf,csv,ppt,pptx,pub,pubx,xml,log,jpg,gif,bmp".Split(",")
        eiwritefilecontents = eiwritefilecontents + "filestoincludeinsearchoptions="
        ' For the twenty-item default UBound is 19, so nineteen commas are written.
        For eix = 0 To UBound(eifilestoincludeinsearchoptions)
            If eix <> UBound(eifilestoincludeinsearchoptions) Then
                eiwritefilecontents = eiwritefilecontents + eifilestoincludeinsearchoptions(eix) + ","
            Else
                eiwritefilecontents = eiwritefilecontents + eifilestoincludeinsearchoptions(eix)
            End If
        Next eix
        eiwritefilecontents = eiwritefilecontents + vbCrLf

        ' The default a~Home contains ~, the same character as the orderingchar default. This
        ' method stores both as plain text and does not relate them.
        If eisettingval(Array.BinarySearch(eisettingvar, "homemenuitem")) IsNot Nothing Then eihomemenuitem = eisettingval(Array.BinarySearch(eisettingvar, "homemenuitem"))
        homemenuitem.Text = eisettingval(Array.BinarySearch(eisettingvar, "homemenuitem"))
        If eihomemenuitem = "" Then eihomemenuitem = "a~Home"
        ' Every part is a string, so & and + give the same text here. The parentheses only group
        ' the right-hand side.
        eiwritefilecontents = eiwritefilecontents + ("homemenuitem=" & eihomemenuitem & vbCrLf)

        ' The thumbnail types default to five items. Two of them, png and jpeg, are in neither the
        ' search list default nor the upload list default.
        If eisettingval(Array.BinarySearch(eisettingvar, "imagetypesforthumbs")).Split(",") IsNot Nothing Then eiimagetypesforthumbs = eisettingval(Array.BinarySearch(eisettingvar, "imagetypesforthumbs")).Split(",")
        imagetypesforthumbs.Text = eisettingval(Array.BinarySearch(eisettingvar, "imagetypesforthumbs"))
        If eiimagetypesforthumbs(0) = "" Then eiimagetypesforthumbs = "jpg,gif,bmp,png,jpeg".Split(",")
        eiwritefilecontents = eiwritefilecontents + "imagetypesforthumbs="
        For eix = 0 To UBound(eiimagetypesforthumbs)
            If eix <> UBound(eiimagetypesforthumbs) Then
                eiwritefilecontents = eiwritefilecontents + eiimagetypesforthumbs(eix) + ","
            Else
                eiwritefilecontents = eiwritefilecontents + eiimagetypesforthumbs(eix)
            End If
        Next eix
        eiwritefilecontents = eiwritefilecontents + vbCrLf

        ' Both IP range settings are scalar, so a value such as a list of ranges is kept as one
        ' string and never split here. Both default to the text "all".
        If eisettingval(Array.BinarySearch(eisettingvar, "iprangesallowedtoseebackendfoldersicon")) IsNot Nothing Then eiiprangesallowedtoseebackendfoldersicon = eisettingval(Array.BinarySearch(eisettingvar, "iprangesallowedtoseebackendfoldersicon"))
        iprangesallowedtoseebackendfoldersicon.Text = eisettingval(Array.BinarySearch(eisettingvar, "iprangesallowedtoseebackendfoldersicon"))
        If eiiprangesallowedtoseebackendfoldersicon = "" Then eiiprangesallowedtoseebackendfoldersicon = "all"
        eiwritefilecontents = eiwritefilecontents + "iprangesallowedtoseebackendfoldersicon=" + eiiprangesallowedtoseebackendfoldersicon + vbCrLf

        If eisettingval(Array.BinarySearch(eisettingvar, "iprangesallowedtoseeeditcolumn")) IsNot Nothing Then eiiprangesallowedtoseeeditcolumn = eisettingval(Array.BinarySearch(eisettingvar, "iprangesallowedtoseeeditcolumn"))
        iprangesallowedtoseeeditcolumn.Text = eisettingval(Array.BinarySearch(eisettingvar, "iprangesallowedtoseeeditcolumn"))
        If eiiprangesallowedtoseeeditcolumn = "" Then eiiprangesallowedtoseeeditcolumn = "all"
        eiwritefilecontents = eiwritefilecontents + "iprangesallowedtoseeeditcolumn=" + eiiprangesallowedtoseeeditcolumn + vbCrLf

        ' For this setting 0, not an empty string, marks it as unset. A stored 0 is therefore
        ' replaced by 2 and can never be kept.
        If eisettingval(Array.BinarySearch(eisettingvar, "menulevels")) IsNot Nothing Then eimenulevels = eisettingval(Array.BinarySearch(eisettingvar, "menulevels"))
        ' The box gets the raw stored text, so a stored "0" shows as 0 in the box while the file
        ' gets 2.
        menulevels.Text = eisettingval(Array.BinarySearch(eisettingvar, "menulevels"))
        If eimenulevels = 0 Then eimenulevels = 2
        ' & turns both sides into text. + would try numeric addition when one side is a number.
        eiwritefilecontents = eiwritefilecontents & "menulevels=" & eimenulevels & vbCrLf

        ' This setting and nocontentpageposttext have no text box here; they are only defaulted
        ' and rewritten. Each is written as a single line, so the value must stay free of line
        ' breaks to be read back as one setting.
        If eisettingval(Array.BinarySearch(eisettingvar, "nocontentpagepretext")) IsNot Nothing Then einocontentpagepretext = eisettingval(Array.BinarySearch(eisettingvar, "nocontentpagepretext"))
        ' This default ends mid-sentence on a single quote, and the posttext default below starts
        ' with one. The two defaults read as one passage when text is placed between them. The
        ' doubled quotes in the literal become single double-quote characters in the value.
        If einocontentpagepretext = "" Then einocontentpagepretext = "<p style=""margin-left:40px; margin-right:40px; font-size:12pt""><b><br><br>Welcome to the '"
        eiwritefilecontents = eiwritefilecontents + "nocontentpagepretext=" + einocontentpagepretext + vbCrLf

        ' The posttext default also holds = signs inside its style attributes, so it too depends
        ' on the rejoin in the parse to be read back whole. Its single quotes need no special
        ' handling.
        If eisettingval(Array.BinarySearch(eisettingvar, "nocontentpageposttext")) IsNot Nothing Then einocontentpageposttext = eisettingval(Array.BinarySearch(eisettingvar, "nocontentpageposttext"))
        If einocontentpageposttext = "" Then einocontentpageposttext = "' section of the Site!<BR /><BR /><BR /></p><p style=""margin-left:40px; margin-right:40px; font-size:8pt"">Use the '+' links on the left to navigate through this area and then select the relevant item<BR /><BR />(If there are no '+' links on the left then this area is under construction, please check back later)</p><BR />"
        ' The whole posttext, markup included, goes out as one line after the key.
        eiwritefilecontents = eiwritefilecontents + "nocontentpageposttext=" + einocontentpageposttext + vbCrLf

        ' The default is one character, but any text is accepted and written back. Nothing checks
        ' its length.
        If eisettingval(Array.BinarySearch(eisettingvar, "orderingchar")) IsNot Nothing Then eiorderingchar = eisettingval(Array.BinarySearch(eisettingvar, "orderingchar"))
        orderingchar.Text = eisettingval(Array.BinarySearch(eisettingvar, "orderingchar"))
        If eiorderingchar = "" Then eiorderingchar = "~"
        eiwritefilecontents = eiwritefilecontents + "orderingchar=" + eiorderingchar + vbCrLf

        ' The default has four items, so the join writes 25,50,100,250 with three commas.
        If eisettingval(Array.BinarySearch(eisettingvar, "resultsperpage")).Split(",") IsNot Nothing Then eiresultsperpage = eisettingval(Array.BinarySearch(eisettingvar, "resultsperpage")).Split(",")
        resultsperpage.Text = eisettingval(Array.BinarySearch(eisettingvar, "resultsperpage"))
        ' The items are kept as text and are not checked to be numbers.
        If eiresultsperpage(0) = "" Then eiresultsperpage = "25,50,100,250".Split(",")
        eiwritefilecontents = eiwritefilecontents + "resultsperpage="
        For eix = 0 To UBound(eiresultsperpage)
            If eix <> UBound(eiresultsperpage) Then
                eiwritefilecontents = eiwritefilecontents + eiresultsperpage(eix) + ","
            Else
                eiwritefilecontents = eiwritefilecontents + eiresultsperpage(eix)
            End If
        Next eix
        eiwritefilecontents = eiwritefilecontents + vbCrLf

        ' An empty item in the middle, as in "Staff Area,,Customer Area", is kept, because only
        ' item 0 is tested. It is written back with both commas.
        If eisettingval(Array.BinarySearch(eisettingvar, "secureareasbyloginname")).Split(",") IsNot Nothing Then eisecureareasbyloginname = eisettingval(Array.BinarySearch(eisettingvar, "secureareasbyloginname")).Split(",")
        secureareasbyloginname.Text = eisettingval(Array.BinarySearch(eisettingvar, "secureareasbyloginname"))
        ' Spaces inside an item are kept, because the split is only on commas. "Customer Area"
        ' stays one item.
        If eisecureareasbyloginname(0) = "" Then eisecureareasbyloginname = "Customer Area,Staff Area".Split(",")
        eiwritefilecontents = eiwritefilecontents + "secureareasbyloginname="
        For eix = 0 To UBound(eisecureareasbyloginname)
            If eix <> UBound(eisecureareasbyloginname) Then
                eiwritefilecontents = eiwritefilecontents + eisecureareasbyloginname(eix) + ","
            Else
                eiwritefilecontents = eiwritefilecontents + eisecureareasbyloginname(eix)
            End If
        Next eix
        eiwritefilecontents = eiwritefilecontents + vbCrLf

        If eisettingval(Array.BinarySearch(eisettingvar, "sidemenuexpanddepth")) IsNot Nothing Then eisidemenuexpanddepth = eisettingval(Array.BinarySearch(eisettingvar, "sidemenuexpanddepth"))
        sidemenuexpanddepth.Text = eisettingval(Array.BinarySearch(eisettingvar, "sidemenuexpanddepth"))
        ' Here the unset test is on text, so a stored "0" is kept. The same goes for the other
        ' scalar settings whose default is written in quotes.
        If eisidemenuexpanddepth = "" Then eisidemenuexpanddepth = "0"
        eiwritefilecontents = eiwritefilecontents + "sidemenuexpanddepth=" + eisidemenuexpanddepth + vbCrLf

        ' The default is the loopback address as text. Its dots need no handling, since only =
        ' and, for list settings, commas have a meaning in this file.
        If eisettingval(Array.BinarySearch(eisettingvar, "smtpservernameoripaddress")) IsNot Nothing Then eismtpservernameoripaddress = eisettingval(Array.BinarySearch(eisettingvar, "smtpservernameoripaddress"))
        smtpservernameoripaddress.Text = eisettingval(Array.BinarySearch(eisettingvar, "smtpservernameoripaddress"))
        If eismtpservernameoripaddress = "" Then eismtpservernameoripaddress = "127.0.0.1"
        eiwritefilecontents = eiwritefilecontents + "smtpservernameoripaddress=" + eismtpservernameoripaddress + vbCrLf

        ' Nothing here checks that the port is a number. The default is written as the text 25.
        If eisettingval(Array.BinarySearch(eisettingvar, "smtpserverport")) IsNot Nothing Then eismtpserverport = eisettingval(Array.BinarySearch(eisettingvar, "smtpserverport"))
        smtpserverport.Text = eisettingval(Array.BinarySearch(eisettingvar, "smtpserverport"))
        If eismtpserverport = "" Then eismtpserverport = "25"
        eiwritefilecontents = eiwritefilecontents + "smtpserverport=" + eismtpserverport + vbCrLf

        If eisettingval(Array.BinarySearch(eisettingvar, "smtpserverusername")) IsNot Nothing Then eismtpserverusername = eisettingval(Array.BinarySearch(eisettingvar, "smtpserverusername"))
        smtpserverusername.Text = eisettingval(Array.BinarySearch(eisettingvar, "smtpserverusername"))
        ' The default is the empty string itself, so an empty or never-set username stays empty.
        ' It is written as a bare "smtpserverusername=" line, which reads back as present but
        ' empty.
        If eismtpserverusername = "" Then eismtpserverusername = ""
        eiwritefilecontents = eiwritefilecontents + "smtpserverusername=" + eismtpserverusername + vbCrLf

        If eisettingval(Array.BinarySearch(eisettingvar, "smtpserverpassword")) IsNot Nothing Then eismtpserverpassword = eisettingval(Array.BinarySearch(eisettingvar, "smtpserverpassword"))
        smtpserverpassword.Text = eisettingval(Array.BinarySearch(eisettingvar, "smtpserverpassword"))
        ' This setting has the same empty default as the username. The password is read, shown in
        ' its box and written back like every other value.
        If eismtpserverpassword = "" Then eismtpserverpassword = ""
        eiwritefilecontents = eiwritefilecontents + "smtpserverpassword=" + eismtpserverpassword + vbCrLf

        If eisettingval(Array.BinarySearch(eisettingvar, "titletext")) IsNot Nothing Then eititletext = eisettingval(Array.BinarySearch(eisettingvar, "titletext"))
        titletext.Text = eisettingval(Array.BinarySearch(eisettingvar, "titletext"))
        ' The spaces in the default are kept, because a value runs from the first = to the end of
        ' its line.
        If eititletext = "" Then eititletext = "Welcome to the Company Intranet"
        eiwritefilecontents = eiwritefilecontents + "titletext=" + eititletext + vbCrLf

        If eisettingval(Array.BinarySearch(eisettingvar, "topmenutabson")) IsNot Nothing Then eitopmenutabson = eisettingval(Array.BinarySearch(eisettingvar, "topmenutabson"))
        topmenutabson.Text = eisettingval(Array.BinarySearch(eisettingvar, "topmenutabson"))
        ' As with sidemenuexpanddepth, a stored "0" is kept here.
        If eitopmenutabson = "" Then eitopmenutabson = "0"
        eiwritefilecontents = eiwritefilecontents + "topmenutabson=" + eitopmenutabson + vbCrLf

        If eisettingval(Array.BinarySearch(eisettingvar, "uncshare")) IsNot Nothing Then eiuncshare = eisettingval(Array.BinarySearch(eisettingvar, "uncshare"))
        uncshare.Text = eisettingval(Array.BinarySearch(eisettingvar, "uncshare"))
        If eiuncshare = "" Then eiuncshare = "Intranet_Content"
        eiwritefilecontents = eiwritefilecontents + "uncshare=" + eiuncshare + vbCrLf

        If eisettingval(Array.BinarySearch(eisettingvar, "uploadablefiles")).Split(",") IsNot Nothing Then eiuploadablefiles = eisettingval(Array.BinarySearch(eisettingvar, "uploadablefiles")).Split(",")
        uploadablefiles.Text = eisettingval(Array.BinarySearch(eisettingvar, "uploadablefiles"))
        ' This default has seventeen items, three fewer than the search list default.
        If eiuploadablefiles(0) = "" Then eiuploadablefiles = "pdf,xls,xlsx,doc,docx,txt,rtf,csv,ppt,pptx,pub,pubx,xml,log,jpg,gif,bmp".Split(",")
        eiwritefilecontents = eiwritefilecontents + "uploadablefiles="
        For eix = 0 To UBound(eiuploadablefiles)
            If eix <> UBound(eiuploadablefiles) Then
                eiwritefilecontents = eiwritefilecontents + eiuploadablefiles(eix) + ","
            Else
                eiwritefilecontents = eiwritefilecontents + eiuploadablefiles(eix)
            End If
        Next eix
        eiwritefilecontents = eiwritefilecontents + vbCrLf

        If eisettingval(Array.BinarySearch(eisettingvar, "useemptyfolders")) IsNot Nothing Then eiuseemptyfolders = eisettingval(Array.BinarySearch(eisettingvar, "useemptyfolders"))
        useemptyfolders.Text = eisettingval(Array.BinarySearch(eisettingvar, "useemptyfolders"))
        ' The default is the text "1". Any other non-empty text is written back as stored.
        If eiuseemptyfolders = "" Then eiuseemptyfolders = "1"
        eiwritefilecontents = eiwritefilecontents + "useemptyfolders=" + eiuseemptyfolders + vbCrLf

        If eisettingval(Array.BinarySearch(eisettingvar, "usersandgroupstoapplymodifyaccesstosecureareas")).Split(",") IsNot Nothing Then eiusersandgroupstoapplymodifyaccesstosecureareas = eisettingval(Array.BinarySearch(eisettingvar, "usersandgroupstoapplymodifyaccesstosecureareas")).Split(",")
        usersandgroupstoapplymodifyaccesstosecureareas.Text = eisettingval(Array.BinarySearch(eisettingvar, "usersandgroupstoapplymodifyaccesstosecureareas"))
        ' The variable holds an array, so even a single default name is split into a one-item
        ' array rather than assigned as text.
        If eiusersandgroupstoapplymodifyaccesstosecureareas(0) = "" Then eiusersandgroupstoapplymodifyaccesstosecureareas = "Power Users".Split(",")
        eiwritefilecontents = eiwritefilecontents + "usersandgroupstoapplymodifyaccesstosecureareas="
        ' This is the same join as for the other lists. The one-item default "Power Users" goes
        ' straight to the else branch and is written with no comma.
        For eix = 0 To UBound(eiusersandgroupstoapplymodifyaccesstosecureareas)
            If eix <> UBound(eiusersandgroupstoapplymodifyaccesstosecureareas) Then
                eiwritefilecontents = eiwritefilecontents + eiusersandgroupstoapplymodifyaccesstosecureareas(eix) + ","
            Else
                eiwritefilecontents = eiwritefilecontents + eiusersandgroupstoapplymodifyaccesstosecureareas(eix)
            End If
        Next eix
        eiwritefilecontents = eiwritefilecontents + vbCrLf

        ' The general file is written before the other two are checked, because a missing one of
        ' those is created as a copy of this file. None of its keys are skin or gradient keys, so
        ' every setting in the copy starts at its default, and the copied general lines are dropped
        ' when that file is rewritten.
        Err.Clear()
        ' WriteAllText creates the file or replaces all of it in one call. The text written is the
        ' [Standard] header plus 26 keys, each on its own line, with the lists joined by commas.
        File.WriteAllText(Server.MapPath("eisettings.ini"), eiwritefilecontents)
        ' A failed write here leaves eiskin.ini and eigradients.ini untouched, since both are
        ' handled after this point.
        If Err.Number <> 0 Then GoTo 90


        ' CopyFile fails when the target already exists, so the copy runs only when the skin file
        ' is missing.
        If My.Computer.FileSystem.FileExists(Server.MapPath("eiskin.ini")) = False Then
            ' If this copy fails, the error is passed over and the next test finds no skin file,
            ' so the skin parse is skipped.
            My.Computer.FileSystem.CopyFile(Server.MapPath("eisettings.ini"), Server.MapPath("eiskin.ini"))
        End If

        ' When this test fails, the arrays still hold the general settings, just as for an empty
        ' skin file. Every skin lookup then misses, and each skin setting keeps its value from
        ' before the call. The write at the end of this section then creates the file.
        If My.Computer.FileSystem.FileExists(MapPath(".") + "\eiskin.ini") Then

            ' Same parse as for eisettings.ini; from here on eisettings and both arrays describe
            ' eiskin.ini.
            Err.Clear()
            ' The Err.Clear just before this read keeps an error passed over from the copy above
            ' from being taken as a read failure.
            eisettings = System.IO.File.ReadAllLines(MapPath(".") + "\eiskin.ini")
            If Err.Number <> 0 Then GoTo 90
            ' The same sort-then-search rule applies here: skin keys must match exactly, and they
            ' are found only because these lines are sorted.
            Array.Sort(eisettings)

            ' If eiskin.ini is empty, the arrays still hold the general settings
            ' parsed above. None of those keys match the skin keys below, so every lookup misses.
            If UBound(eisettings) <> -1 Then

                ' ReDim discards the general settings parsed earlier, so from here on no general
                ' key can be found. All general values were already written above.
                ReDim eisettingvar(UBound(eisettings))
                ReDim eisettingval(UBound(eisettings))
                Dim tempsplit() As String
                For eix = LBound(eisettings) To UBound(eisettings)

                    tempsplit = eisettings(eix).Split("=")

                    If eisettings(eix).Contains("=") Then
                        eisettingvar(eix) = tempsplit(0)
                        eisettingval(eix) = tempsplit(1)
                        For eiy = LBound(tempsplit) + 2 To UBound(tempsplit)            'Allow the = sign to be part of the setting
                            eisettingval(eix) = eisettingval(eix) + "=" + tempsplit(eiy)
                        Next eiy
                    End If

                Next eix

            End If
        End If

        ' Skin settings use the same scalar pattern and the same rewrite; any line in eiskin.ini
        ' whose key is not listed below is dropped.
        eiwritefilecontents = "[Standard]" + vbCrLf

        ' Colour values are stored as text and never checked. Names such as white and hex codes
        ' such as #2680ba both pass through unchanged.
        If eisettingval(Array.BinarySearch(eisettingvar, "backgroundcolour")) IsNot Nothing Then eibackgroundcolour = eisettingval(Array.BinarySearch(eisettingvar, "backgroundcolour"))
        backgroundcolour.Text = eisettingval(Array.BinarySearch(eisettingvar, "backgroundcolour"))
        If eibackgroundcolour = "" Then eibackgroundcolour = "white"
        eiwritefilecontents = eiwritefilecontents + "backgroundcolour=" + eibackgroundcolour + vbCrLf

        If eisettingval(Array.BinarySearch(eisettingvar, "backgroundimage")) IsNot Nothing Then eibackgroundimage = eisettingval(Array.BinarySearch(eisettingvar, "backgroundimage"))
        backgroundimage.Text = eisettingval(Array.BinarySearch(eisettingvar, "backgroundimage"))
        ' This default is empty, so an image key with no value stays empty and is written as a
        ' bare key. The same holds for the other image keys whose default is the empty string.
        If eibackgroundimage = "" Then eibackgroundimage = ""
        eiwritefilecontents = eiwritefilecontents + "backgroundimage=" + eibackgroundimage + vbCrLf

        If eisettingval(Array.BinarySearch(eisettingvar, "bodybackgroundcolour")) IsNot Nothing Then eibodybackgroundcolour = eisettingval(Array.BinarySearch(eisettingvar, "bodybackgroundcolour"))
        bodybackgroundcolour.Text = eisettingval(Array.BinarySearch(eisettingvar, "bodybackgroundcolour"))
        If eibodybackgroundcolour = "" Then eibodybackgroundcolour = "white"
        eiwritefilecontents = eiwritefilecontents + "bodybackgroundcolour=" + eibodybackgroundcolour + vbCrLf

        If eisettingval(Array.BinarySearch(eisettingvar, "bodybackgroundimage")) IsNot Nothing Then eibodybackgroundimage = eisettingval(Array.BinarySearch(eisettingvar, "bodybackgroundimage"))
        bodybackgroundimage.Text = eisettingval(Array.BinarySearch(eisettingvar, "bodybackgroundimage"))
        If eibodybackgroundimage = "" Then eibodybackgroundimage = ""
        eiwritefilecontents = eiwritefilecontents + "bodybackgroundimage=" + eibodybackgroundimage + vbCrLf

        If eisettingval(Array.BinarySearch(eisettingvar, "bodybackgroundimageorientation")) IsNot Nothing Then eibodybackgroundimageorientation = eisettingval(Array.BinarySearch(eisettingvar, "bodybackgroundimageorientation"))
        bodybackgroundimageorientation.Text = eisettingval(Array.BinarySearch(eisettingvar, "bodybackgroundimageorientation"))
        ' The orientation keys default to the text vertical. Nothing restricts them to a fixed set
        ' of words.
        If eibodybackgroundimageorientation = "" Then eibodybackgroundimageorientation = "vertical"
        eiwritefilecontents = eiwritefilecontents + "bodybackgroundimageorientation=" + eibodybackgroundimageorientation + vbCrLf

        ' defaultfont is scalar, so the comma in arial,sans-serif stays inside the single value.
        ' Only the list settings of the general file are split on commas.
        If eisettingval(Array.BinarySearch(eisettingvar, "defaultfont")) IsNot Nothing Then eidefaultfont = eisettingval(Array.BinarySearch(eisettingvar, "defaultfont"))
        defaultfont.Text = eisettingval(Array.BinarySearch(eisettingvar, "defaultfont"))
        If eidefaultfont = "" Then eidefaultfont = "arial,sans-serif"
        eiwritefilecontents = eiwritefilecontents + "defaultfont=" + eidefaultfont + vbCrLf

        If eisettingval(Array.BinarySearch(eisettingvar, "defaultfontcolour")) IsNot Nothing Then eidefaultfontcolour = eisettingval(Array.BinarySearch(eisettingvar, "defaultfontcolour"))
        defaultfontcolour.Text = eisettingval(Array.BinarySearch(eisettingvar, "defaultfontcolour"))
        ' Three-digit and six-digit hex codes, in upper or lower case, are all kept exactly as
        ' written.
        If eidefaultfontcolour = "" Then eidefaultfontcolour = "#333"
        eiwritefilecontents = eiwritefilecontents + "defaultfontcolour=" + eidefaultfontcolour + vbCrLf

        If eisettingval(Array.BinarySearch(eisettingvar, "defaultfonthovercolour")) IsNot Nothing Then eidefaultfonthovercolour = eisettingval(Array.BinarySearch(eisettingvar, "defaultfonthovercolour"))
        defaultfonthovercolour.Text = eisettingval(Array.BinarySearch(eisettingvar, "defaultfonthovercolour"))
        If eidefaultfonthovercolour = "" Then eidefaultfonthovercolour = "#2680ba"
        eiwritefilecontents = eiwritefilecontents + "defaultfonthovercolour=" + eidefaultfonthovercolour + vbCrLf

        If eisettingval(Array.BinarySearch(eisettingvar, "defaultfontsize")) IsNot Nothing Then eidefaultfontsize = eisettingval(Array.BinarySearch(eisettingvar, "defaultfontsize"))
        defaultfontsize.Text = eisettingval(Array.BinarySearch(eisettingvar, "defaultfontsize"))
        ' Sizes keep their unit inside the text, as 7.5pt does. The dot needs no handling.
        If eidefaultfontsize = "" Then eidefaultfontsize = "7.5pt"
        eiwritefilecontents = eiwritefilecontents + "defaultfontsize=" + eidefaultfontsize + vbCrLf

        If eisettingval(Array.BinarySearch(eisettingvar, "defaultfontweight")) IsNot Nothing Then eidefaultfontweight = eisettingval(Array.BinarySearch(eisettingvar, "defaultfontweight"))
        defaultfontweight.Text = eisettingval(Array.BinarySearch(eisettingvar, "defaultfontweight"))
        If eidefaultfontweight = "" Then eidefaultfontweight = "bold"
        eiwritefilecontents = eiwritefilecontents + "defaultfontweight=" + eidefaultfontweight + vbCrLf

        If eisettingval(Array.BinarySearch(eisettingvar, "defaultfontdecoration")) IsNot Nothing Then eidefaultfontdecoration = eisettingval(Array.BinarySearch(eisettingvar, "defaultfontdecoration"))
        defaultfontdecoration.Text = eisettingval(Array.BinarySearch(eisettingvar, "defaultfontdecoration"))
        If eidefaultfontdecoration = "" Then eidefaultfontdecoration = "none"
        eiwritefilecontents = eiwritefilecontents + "defaultfontdecoration=" + eidefaultfontdecoration + vbCrLf

        If eisettingval(Array.BinarySearch(eisettingvar, "defaultfonthoverdecoration")) IsNot Nothing Then eidefaultfonthoverdecoration = eisettingval(Array.BinarySearch(eisettingvar, "defaultfonthoverdecoration"))
        defaultfonthoverdecoration.Text = eisettingval(Array.BinarySearch(eisettingvar, "defaultfonthoverdecoration"))
        If eidefaultfonthoverdecoration = "" Then eidefaultfonthoverdecoration = "none"
        eiwritefilecontents = eiwritefilecontents + "defaultfonthoverdecoration=" + eidefaultfonthoverdecoration + vbCrLf

        ' The two file list back colours are separate keys with different defaults, and each is
        ' looked up and written on its own.
        If eisettingval(Array.BinarySearch(eisettingvar, "filelistbackcolour1")) IsNot Nothing Then eifilelistbackcolour1 = eisettingval(Array.BinarySearch(eisettingvar, "filelistbackcolour1"))
        filelistbackcolour1.Text = eisettingval(Array.BinarySearch(eisettingvar, "filelistbackcolour1"))
        If eifilelistbackcolour1 = "" Then eifilelistbackcolour1 = "#cccccc"
        eiwritefilecontents = eiwritefilecontents + "filelistbackcolour1=" + eifilelistbackcolour1 + vbCrLf

        If eisettingval(Array.BinarySearch(eisettingvar, "filelistbackcolour2")) IsNot Nothing Then eifilelistbackcolour2 = eisettingval(Array.BinarySearch(eisettingvar, "filelistbackcolour2"))
        filelistbackcolour2.Text = eisettingval(Array.BinarySearch(eisettingvar, "filelistbackcolour2"))
        If eifilelistbackcolour2 = "" Then eifilelistbackcolour2 = "#E3EAEB"
        eiwritefilecontents = eiwritefilecontents + "filelistbackcolour2=" + eifilelistbackcolour2 + vbCrLf

        If eisettingval(Array.BinarySearch(eisettingvar, "filelistcolour")) IsNot Nothing Then eifilelistcolour = eisettingval(Array.BinarySearch(eisettingvar, "filelistcolour"))
        filelistcolour.Text = eisettingval(Array.BinarySearch(eisettingvar, "filelistcolour"))
        If eifilelistcolour = "" Then eifilelistcolour = "#00688B"
        eiwritefilecontents = eiwritefilecontents + "filelistcolour=" + eifilelistcolour + vbCrLf

        If eisettingval(Array.BinarySearch(eisettingvar, "filelistheaderbackgroundcolour")) IsNot Nothing Then eifilelistheaderbackgroundcolour = eisettingval(Array.BinarySearch(eisettingvar, "filelistheaderbackgroundcolour"))
        filelistheaderbackgroundcolour.Text = eisettingval(Array.BinarySearch(eisettingvar, "filelistheaderbackgroundcolour"))
        If eifilelistheaderbackgroundcolour = "" Then eifilelistheaderbackgroundcolour = "#2680ba"
        eiwritefilecontents = eiwritefilecontents + "filelistheaderbackgroundcolour=" + eifilelistheaderbackgroundcolour + vbCrLf

        If eisettingval(Array.BinarySearch(eisettingvar, "filelistheaderbackgroundimage")) IsNot Nothing Then eifilelistheaderbackgroundimage = eisettingval(Array.BinarySearch(eisettingvar, "filelistheaderbackgroundimage"))
        filelistheaderbackgroundimage.Text = eisettingval(Array.BinarySearch(eisettingvar, "filelistheaderbackgroundimage"))
        ' images/bg1.png is also the default of topmenubackgroundimage and of bg1imagename in the
        ' gradients file. They are separate keys, so changing one leaves the others as they are.
        If eifilelistheaderbackgroundimage = "" Then eifilelistheaderbackgroundimage = "images/bg1.png"
        eiwritefilecontents = eiwritefilecontents + "filelistheaderbackgroundimage=" + eifilelistheaderbackgroundimage + vbCrLf

        If eisettingval(Array.BinarySearch(eisettingvar, "filelistheadercolour")) IsNot Nothing Then eifilelistheadercolour = eisettingval(Array.BinarySearch(eisettingvar, "filelistheadercolour"))
        filelistheadercolour.Text = eisettingval(Array.BinarySearch(eisettingvar, "filelistheadercolour"))
        If eifilelistheadercolour = "" Then eifilelistheadercolour = "#eeeeee"
        eiwritefilecontents = eiwritefilecontents + "filelistheadercolour=" + eifilelistheadercolour + vbCrLf

        If eisettingval(Array.BinarySearch(eisettingvar, "filelisthovercolour")) IsNot Nothing Then eifilelisthovercolour = eisettingval(Array.BinarySearch(eisettingvar, "filelisthovercolour"))
        filelisthovercolour.Text = eisettingval(Array.BinarySearch(eisettingvar, "filelisthovercolour"))
        If eifilelisthovercolour = "" Then eifilelisthovercolour = "#2680ba"
        eiwritefilecontents = eiwritefilecontents + "filelisthovercolour=" + eifilelisthovercolour + vbCrLf

        If eisettingval(Array.BinarySearch(eisettingvar, "frametransparency")) IsNot Nothing Then eiframetransparency = eisettingval(Array.BinarySearch(eisettingvar, "frametransparency"))
        frametransparency.Text = eisettingval(Array.BinarySearch(eisettingvar, "frametransparency"))
        If eiframetransparency = "" Then eiframetransparency = "0"
        eiwritefilecontents = eiwritefilecontents + "frametransparency=" + eiframetransparency + vbCrLf

        If eisettingval(Array.BinarySearch(eisettingvar, "genericbackgroundcolour")) IsNot Nothing Then eigenericbackgroundcolour = eisettingval(Array.BinarySearch(eisettingvar, "genericbackgroundcolour"))
        genericbackgroundcolour.Text = eisettingval(Array.BinarySearch(eisettingvar, "genericbackgroundcolour"))
        If eigenericbackgroundcolour = "" Then eigenericbackgroundcolour = "white"
        eiwritefilecontents = eiwritefilecontents + "genericbackgroundcolour=" + eigenericbackgroundcolour + vbCrLf

        If eisettingval(Array.BinarySearch(eisettingvar, "genericbackgroundimage")) IsNot Nothing Then eigenericbackgroundimage = eisettingval(Array.BinarySearch(eisettingvar, "genericbackgroundimage"))
        genericbackgroundimage.Text = eisettingval(Array.BinarySearch(eisettingvar, "genericbackgroundimage"))
        If eigenericbackgroundimage = "" Then eigenericbackgroundimage = ""
        eiwritefilecontents = eiwritefilecontents + "genericbackgroundimage=" + eigenericbackgroundimage + vbCrLf

        If eisettingval(Array.BinarySearch(eisettingvar, "headerautosizetologoheight")) IsNot Nothing Then eiheaderautosizetologoheight = eisettingval(Array.BinarySearch(eisettingvar, "headerautosizetologoheight"))
        headerautosizetologoheight.Text = eisettingval(Array.BinarySearch(eisettingvar, "headerautosizetologoheight"))
        If eiheaderautosizetologoheight = "" Then eiheaderautosizetologoheight = "1"
        eiwritefilecontents = eiwritefilecontents + "headerautosizetologoheight=" + eiheaderautosizetologoheight + vbCrLf

        If eisettingval(Array.BinarySearch(eisettingvar, "headerbackgroundcolour")) IsNot Nothing Then eiheaderbackgroundcolour = eisettingval(Array.BinarySearch(eisettingvar, "headerbackgroundcolour"))
        headerbackgroundcolour.Text = eisettingval(Array.BinarySearch(eisettingvar, "headerbackgroundcolour"))
        If eiheaderbackgroundcolour = "" Then eiheaderbackgroundcolour = "white"
        eiwritefilecontents = eiwritefilecontents + "headerbackgroundcolour=" + eiheaderbackgroundcolour + vbCrLf

        If eisettingval(Array.BinarySearch(eisettingvar, "headerbackgroundimage")) IsNot Nothing Then eiheaderbackgroundimage = eisettingval(Array.BinarySearch(eisettingvar, "headerbackgroundimage"))
        headerbackgroundimage.Text = eisettingval(Array.BinarySearch(eisettingvar, "headerbackgroundimage"))
        If eiheaderbackgroundimage = "" Then eiheaderbackgroundimage = ""
        eiwritefilecontents = eiwritefilecontents + "headerbackgroundimage=" + eiheaderbackgroundimage + vbCrLf

        If eisettingval(Array.BinarySearch(eisettingvar, "headerbackgroundimageorientation")) IsNot Nothing Then eiheaderbackgroundimageorientation = eisettingval(Array.BinarySearch(eisettingvar, "headerbackgroundimageorientation"))
        headerbackgroundimageorientation.Text = eisettingval(Array.BinarySearch(eisettingvar, "headerbackgroundimageorientation"))
        If eiheaderbackgroundimageorientation = "" Then eiheaderbackgroundimageorientation = "vertical"
        eiwritefilecontents = eiwritefilecontents + "headerbackgroundimageorientation=" + eiheaderbackgroundimageorientation + vbCrLf

        If eisettingval(Array.BinarySearch(eisettingvar, "headerheight")) IsNot Nothing Then eiheaderheight = eisettingval(Array.BinarySearch(eisettingvar, "headerheight"))
        headerheight.Text = eisettingval(Array.BinarySearch(eisettingvar, "headerheight"))
        ' 0 marks this setting as unset, so a stored 0 becomes 78.
        If eiheaderheight = 0 Then eiheaderheight = 78
        eiwritefilecontents = eiwritefilecontents & "headerheight=" & eiheaderheight & vbCrLf

        If eisettingval(Array.BinarySearch(eisettingvar, "headertext")) IsNot Nothing Then eiheadertext = eisettingval(Array.BinarySearch(eisettingvar, "headertext"))
        headertext.Text = eisettingval(Array.BinarySearch(eisettingvar, "headertext"))
        ' This default differs from the titletext default in the general file. The two keys live
        ' in separate files and are not linked here.
        If eiheadertext = "" Then eiheadertext = "Company Intranet"
        eiwritefilecontents = eiwritefilecontents + "headertext=" + eiheadertext + vbCrLf

        If eisettingval(Array.BinarySearch(eisettingvar, "headertextcolour")) IsNot Nothing Then eiheadertextcolour = eisettingval(Array.BinarySearch(eisettingvar, "headertextcolour"))
        headertextcolour.Text = eisettingval(Array.BinarySearch(eisettingvar, "headertextcolour"))
        If eiheadertextcolour = "" Then eiheadertextcolour = "#333"
        eiwritefilecontents = eiwritefilecontents + "headertextcolour=" + eiheadertextcolour + vbCrLf

        If eisettingval(Array.BinarySearch(eisettingvar, "headertextfont")) IsNot Nothing Then eiheadertextfont = eisettingval(Array.BinarySearch(eisettingvar, "headertextfont"))
        headertextfont.Text = eisettingval(Array.BinarySearch(eisettingvar, "headertextfont"))
        ' A font name with spaces, as in the default, is kept whole because a value runs from the
        ' first = to the end of its line.
        If eiheadertextfont = "" Then eiheadertextfont = "Times New Roman"
        eiwritefilecontents = eiwritefilecontents + "headertextfont=" + eiheadertextfont + vbCrLf

        If eisettingval(Array.BinarySearch(eisettingvar, "headertextfontsize")) IsNot Nothing Then eiheadertextfontsize = eisettingval(Array.BinarySearch(eisettingvar, "headertextfontsize"))
        headertextfontsize.Text = eisettingval(Array.BinarySearch(eisettingvar, "headertextfontsize"))
        If eiheadertextfontsize = "" Then eiheadertextfontsize = "22pt"
        eiwritefilecontents = eiwritefilecontents + "headertextfontsize=" + eiheadertextfontsize + vbCrLf

        If eisettingval(Array.BinarySearch(eisettingvar, "headertextfontweight")) IsNot Nothing Then eiheadertextfontweight = eisettingval(Array.BinarySearch(eisettingvar, "headertextfontweight"))
        headertextfontweight.Text = eisettingval(Array.BinarySearch(eisettingvar, "headertextfontweight"))
        If eiheadertextfontweight = "" Then eiheadertextfontweight = "bold"
        eiwritefilecontents = eiwritefilecontents + "headertextfontweight=" + eiheadertextfontweight + vbCrLf

        If eisettingval(Array.BinarySearch(eisettingvar, "headertextfromleft")) IsNot Nothing Then eiheadertextfromleft = eisettingval(Array.BinarySearch(eisettingvar, "headertextfromleft"))
        headertextfromleft.Text = eisettingval(Array.BinarySearch(eisettingvar, "headertextfromleft"))
        ' Position values such as 12 and 5 carry no unit, unlike the font sizes above. Each is
        ' written back exactly as held.
        If eiheadertextfromleft = "" Then eiheadertextfromleft = "12"
        eiwritefilecontents = eiwritefilecontents + "headertextfromleft=" + eiheadertextfromleft + vbCrLf

        If eisettingval(Array.BinarySearch(eisettingvar, "headertextfromtop")) IsNot Nothing Then eiheadertextfromtop = eisettingval(Array.BinarySearch(eisettingvar, "headertextfromtop"))
        headertextfromtop.Text = eisettingval(Array.BinarySearch(eisettingvar, "headertextfromtop"))
        If eiheadertextfromtop = "" Then eiheadertextfromtop = "5"
        eiwritefilecontents = eiwritefilecontents + "headertextfromtop=" + eiheadertextfromtop + vbCrLf

        If eisettingval(Array.BinarySearch(eisettingvar, "logofromleft")) IsNot Nothing Then eilogofromleft = eisettingval(Array.BinarySearch(eisettingvar, "logofromleft"))
        logofromleft.Text = eisettingval(Array.BinarySearch(eisettingvar, "logofromleft"))
        If eilogofromleft = "" Then eilogofromleft = "0"
        eiwritefilecontents = eiwritefilecontents + "logofromleft=" + eilogofromleft + vbCrLf

        If eisettingval(Array.BinarySearch(eisettingvar, "logofromtop")) IsNot Nothing Then eilogofromtop = eisettingval(Array.BinarySearch(eisettingvar, "logofromtop"))
        logofromtop.Text = eisettingval(Array.BinarySearch(eisettingvar, "logofromtop"))
        If eilogofromtop = "" Then eilogofromtop = "0"
        eiwritefilecontents = eiwritefilecontents + "logofromtop=" + eilogofromtop + vbCrLf

        If eisettingval(Array.BinarySearch(eisettingvar, "logoname")) IsNot Nothing Then eilogoname = eisettingval(Array.BinarySearch(eisettingvar, "logoname"))
        logoname.Text = eisettingval(Array.BinarySearch(eisettingvar, "logoname"))
        If eilogoname = "" Then eilogoname = "images/easyintranet.bmp"
        eiwritefilecontents = eiwritefilecontents + "logoname=" + eilogoname + vbCrLf

        If eisettingval(Array.BinarySearch(eisettingvar, "mainbordercolour")) IsNot Nothing Then eimainbordercolour = eisettingval(Array.BinarySearch(eisettingvar, "mainbordercolour"))
        mainbordercolour.Text = eisettingval(Array.BinarySearch(eisettingvar, "mainbordercolour"))
        If eimainbordercolour = "" Then eimainbordercolour = "transparent"
        eiwritefilecontents = eiwritefilecontents + "mainbordercolour=" + eimainbordercolour + vbCrLf

        If eisettingval(Array.BinarySearch(eisettingvar, "menufromleft")) IsNot Nothing Then eimenufromleft = eisettingval(Array.BinarySearch(eisettingvar, "menufromleft"))
        menufromleft.Text = eisettingval(Array.BinarySearch(eisettingvar, "menufromleft"))
        ' 0 marks this setting as unset, so a stored 0 becomes 150.
        If eimenufromleft = 0 Then eimenufromleft = 150
        eiwritefilecontents = eiwritefilecontents & "menufromleft=" & eimenufromleft & vbCrLf

        If eisettingval(Array.BinarySearch(eisettingvar, "nocontentpagebackcolour")) IsNot Nothing Then einocontentpagebackcolour = eisettingval(Array.BinarySearch(eisettingvar, "nocontentpagebackcolour"))
        nocontentpagebackcolour.Text = eisettingval(Array.BinarySearch(eisettingvar, "nocontentpagebackcolour"))
        If einocontentpagebackcolour = "" Then einocontentpagebackcolour = "#eeeeee"
        eiwritefilecontents = eiwritefilecontents + "nocontentpagebackcolour=" + einocontentpagebackcolour + vbCrLf

        If eisettingval(Array.BinarySearch(eisettingvar, "nocontentpageforecolour")) IsNot Nothing Then einocontentpageforecolour = eisettingval(Array.BinarySearch(eisettingvar, "nocontentpageforecolour"))
        nocontentpageforecolour.Text = eisettingval(Array.BinarySearch(eisettingvar, "nocontentpageforecolour"))
        If einocontentpageforecolour = "" Then einocontentpageforecolour = "#333"
        eiwritefilecontents = eiwritefilecontents + "nocontentpageforecolour=" + einocontentpageforecolour + vbCrLf

        If eisettingval(Array.BinarySearch(eisettingvar, "screenwidth")) IsNot Nothing Then eiscreenwidth = eisettingval(Array.BinarySearch(eisettingvar, "screenwidth"))
        screenwidth.Text = eisettingval(Array.BinarySearch(eisettingvar, "screenwidth"))
        ' Percent widths keep the % sign as part of the text. screenwidth defaults to 100% and
        ' sidewidth to 20%.
        If eiscreenwidth = "" Then eiscreenwidth = "100%"
        eiwritefilecontents = eiwritefilecontents + "screenwidth=" + eiscreenwidth + vbCrLf

        If eisettingval(Array.BinarySearch(eisettingvar, "sidebackgroundcolour")) IsNot Nothing Then eisidebackgroundcolour = eisettingval(Array.BinarySearch(eisettingvar, "sidebackgroundcolour"))
        sidebackgroundcolour.Text = eisettingval(Array.BinarySearch(eisettingvar, "sidebackgroundcolour"))
        If eisidebackgroundcolour = "" Then eisidebackgroundcolour = "#C6D6E3"
        eiwritefilecontents = eiwritefilecontents + "sidebackgroundcolour=" + eisidebackgroundcolour + vbCrLf

        If eisettingval(Array.BinarySearch(eisettingvar, "sidebackgroundimage")) IsNot Nothing Then eisidebackgroundimage = eisettingval(Array.BinarySearch(eisettingvar, "sidebackgroundimage"))
        sidebackgroundimage.Text = eisettingval(Array.BinarySearch(eisettingvar, "sidebackgroundimage"))
        If eisidebackgroundimage = "" Then eisidebackgroundimage = ""
        eiwritefilecontents = eiwritefilecontents + "sidebackgroundimage=" + eisidebackgroundimage + vbCrLf

        If eisettingval(Array.BinarySearch(eisettingvar, "sidebackgroundimageorientation")) IsNot Nothing Then eisidebackgroundimageorientation = eisettingval(Array.BinarySearch(eisettingvar, "sidebackgroundimageorientation"))
        sidebackgroundimageorientation.Text = eisettingval(Array.BinarySearch(eisettingvar, "sidebackgroundimageorientation"))
        If eisidebackgroundimageorientation = "" Then eisidebackgroundimageorientation = "vertical"
        eiwritefilecontents = eiwritefilecontents + "sidebackgroundimageorientation=" + eisidebackgroundimageorientation + vbCrLf

        If eisettingval(Array.BinarySearch(eisettingvar, "sidemenuforecolour")) IsNot Nothing Then eisidemenuforecolour = eisettingval(Array.BinarySearch(eisettingvar, "sidemenuforecolour"))
        sidemenuforecolour.Text = eisettingval(Array.BinarySearch(eisettingvar, "sidemenuforecolour"))
        If eisidemenuforecolour = "" Then eisidemenuforecolour = "#333"
        eiwritefilecontents = eiwritefilecontents + "sidemenuforecolour=" + eisidemenuforecolour + vbCrLf

        If eisettingval(Array.BinarySearch(eisettingvar, "sidemenuhoverforecolour")) IsNot Nothing Then eisidemenuhoverforecolour = eisettingval(Array.BinarySearch(eisettingvar, "sidemenuhoverforecolour"))
        sidemenuhoverforecolour.Text = eisettingval(Array.BinarySearch(eisettingvar, "sidemenuhoverforecolour"))
        If eisidemenuhoverforecolour = "" Then eisidemenuhoverforecolour = "white"
        eiwritefilecontents = eiwritefilecontents + "sidemenuhoverforecolour=" + eisidemenuhoverforecolour + vbCrLf

        If eisettingval(Array.BinarySearch(eisettingvar, "sidemenuhoverbackcolour")) IsNot Nothing Then eisidemenuhoverbackcolour = eisettingval(Array.BinarySearch(eisettingvar, "sidemenuhoverbackcolour"))
        sidemenuhoverbackcolour.Text = eisettingval(Array.BinarySearch(eisettingvar, "sidemenuhoverbackcolour"))
        ' The hover and selected back colours share the default #284E98 but are separate keys,
        ' each written on its own line.
        If eisidemenuhoverbackcolour = "" Then eisidemenuhoverbackcolour = "#284E98"
        eiwritefilecontents = eiwritefilecontents + "sidemenuhoverbackcolour=" + eisidemenuhoverbackcolour + vbCrLf

        If eisettingval(Array.BinarySearch(eisettingvar, "sidemenuselectedforecolour")) IsNot Nothing Then eisidemenuselectedforecolour = eisettingval(Array.BinarySearch(eisettingvar, "sidemenuselectedforecolour"))
        sidemenuselectedforecolour.Text = eisettingval(Array.BinarySearch(eisettingvar, "sidemenuselectedforecolour"))
        If eisidemenuselectedforecolour = "" Then eisidemenuselectedforecolour = "white"
        eiwritefilecontents = eiwritefilecontents + "sidemenuselectedforecolour=" + eisidemenuselectedforecolour + vbCrLf

        If eisettingval(Array.BinarySearch(eisettingvar, "sidemenuselectedbackcolour")) IsNot Nothing Then eisidemenuselectedbackcolour = eisettingval(Array.BinarySearch(eisettingvar, "sidemenuselectedbackcolour"))
        sidemenuselectedbackcolour.Text = eisettingval(Array.BinarySearch(eisettingvar, "sidemenuselectedbackcolour"))
        If eisidemenuselectedbackcolour = "" Then eisidemenuselectedbackcolour = "#284E98"
        eiwritefilecontents = eiwritefilecontents + "sidemenuselectedbackcolour=" + eisidemenuselectedbackcolour + vbCrLf

        If eisettingval(Array.BinarySearch(eisettingvar, "sidewhereamiforecolour")) IsNot Nothing Then eisidewhereamiforecolour = eisettingval(Array.BinarySearch(eisettingvar, "sidewhereamiforecolour"))
        sidewhereamiforecolour.Text = eisettingval(Array.BinarySearch(eisettingvar, "sidewhereamiforecolour"))
        If eisidewhereamiforecolour = "" Then eisidewhereamiforecolour = "#333"
        eiwritefilecontents = eiwritefilecontents + "sidewhereamiforecolour=" + eisidewhereamiforecolour + vbCrLf

        If eisettingval(Array.BinarySearch(eisettingvar, "sidewidth")) IsNot Nothing Then eisidewidth = eisettingval(Array.BinarySearch(eisettingvar, "sidewidth"))
        sidewidth.Text = eisettingval(Array.BinarySearch(eisettingvar, "sidewidth"))
        If eisidewidth = "" Then eisidewidth = "20%"
        eiwritefilecontents = eiwritefilecontents + "sidewidth=" + eisidewidth + vbCrLf

        If eisettingval(Array.BinarySearch(eisettingvar, "tabcolour")) IsNot Nothing Then eitabcolour = eisettingval(Array.BinarySearch(eisettingvar, "tabcolour"))
        tabcolour.Text = eisettingval(Array.BinarySearch(eisettingvar, "tabcolour"))
        If eitabcolour = "" Then eitabcolour = "#868A8A"
        eiwritefilecontents = eiwritefilecontents + "tabcolour=" + eitabcolour + vbCrLf

        If eisettingval(Array.BinarySearch(eisettingvar, "topmenuforecolour")) IsNot Nothing Then eitopmenuforecolour = eisettingval(Array.BinarySearch(eisettingvar, "topmenuforecolour"))
        topmenuforecolour.Text = eisettingval(Array.BinarySearch(eisettingvar, "topmenuforecolour"))
        If eitopmenuforecolour = "" Then eitopmenuforecolour = "#222222"
        eiwritefilecontents = eiwritefilecontents + "topmenuforecolour=" + eitopmenuforecolour + vbCrLf

        If eisettingval(Array.BinarySearch(eisettingvar, "topmenubackgroundcolour")) IsNot Nothing Then eitopmenubackgroundcolour = eisettingval(Array.BinarySearch(eisettingvar, "topmenubackgroundcolour"))
        topmenubackgroundcolour.Text = eisettingval(Array.BinarySearch(eisettingvar, "topmenubackgroundcolour"))
        If eitopmenubackgroundcolour = "" Then eitopmenubackgroundcolour = "#eeeeee"
        eiwritefilecontents = eiwritefilecontents + "topmenubackgroundcolour=" + eitopmenubackgroundcolour + vbCrLf

        If eisettingval(Array.BinarySearch(eisettingvar, "topmenubackgroundimage")) IsNot Nothing Then eitopmenubackgroundimage = eisettingval(Array.BinarySearch(eisettingvar, "topmenubackgroundimage"))
        topmenubackgroundimage.Text = eisettingval(Array.BinarySearch(eisettingvar, "topmenubackgroundimage"))
        If eitopmenubackgroundimage = "" Then eitopmenubackgroundimage = "images/bg1.png"
        eiwritefilecontents = eiwritefilecontents + "topmenubackgroundimage=" + eitopmenubackgroundimage + vbCrLf

        If eisettingval(Array.BinarySearch(eisettingvar, "topmenubackgroundimageorientation")) IsNot Nothing Then eitopmenubackgroundimageorientation = eisettingval(Array.BinarySearch(eisettingvar, "topmenubackgroundimageorientation"))
        topmenubackgroundimageorientation.Text = eisettingval(Array.BinarySearch(eisettingvar, "topmenubackgroundimageorientation"))
        If eitopmenubackgroundimageorientation = "" Then eitopmenubackgroundimageorientation = "vertical"
        eiwritefilecontents = eiwritefilecontents + "topmenubackgroundimageorientation=" + eitopmenubackgroundimageorientation + vbCrLf

        If eisettingval(Array.BinarySearch(eisettingvar, "topmenuhoverforecolour")) IsNot Nothing Then eitopmenuhoverforecolour = eisettingval(Array.BinarySearch(eisettingvar, "topmenuhoverforecolour"))
        topmenuhoverforecolour.Text = eisettingval(Array.BinarySearch(eisettingvar, "topmenuhoverforecolour"))
        If eitopmenuhoverforecolour = "" Then eitopmenuhoverforecolour = "#222222"
        eiwritefilecontents = eiwritefilecontents + "topmenuhoverforecolour=" + eitopmenuhoverforecolour + vbCrLf

        If eisettingval(Array.BinarySearch(eisettingvar, "topmenuhoverbackcolour")) IsNot Nothing Then eitopmenuhoverbackcolour = eisettingval(Array.BinarySearch(eisettingvar, "topmenuhoverbackcolour"))
        topmenuhoverbackcolour.Text = eisettingval(Array.BinarySearch(eisettingvar, "topmenuhoverbackcolour"))
        If eitopmenuhoverbackcolour = "" Then eitopmenuhoverbackcolour = "#eeeeee"
        eiwritefilecontents = eiwritefilecontents + "topmenuhoverbackcolour=" + eitopmenuhoverbackcolour + vbCrLf

        ' This key and the next two are spelled with color, not colour. The lookup is exact, so a
        ' line that uses the other spelling does not match; the setting gets its default and that
        ' line is dropped on rewrite.
        If eisettingval(Array.BinarySearch(eisettingvar, "topmenuforecolorpopout")) IsNot Nothing Then eitopmenuforecolorpopout = eisettingval(Array.BinarySearch(eisettingvar, "topmenuforecolorpopout"))
        topmenuforecolorpopout.Text = eisettingval(Array.BinarySearch(eisettingvar, "topmenuforecolorpopout"))
        If eitopmenuforecolorpopout = "" Then eitopmenuforecolorpopout = "#333333"
        eiwritefilecontents = eiwritefilecontents + "topmenuforecolorpopout=" + eitopmenuforecolorpopout + vbCrLf

        If eisettingval(Array.BinarySearch(eisettingvar, "topmenubackcolorpopout")) IsNot Nothing Then eitopmenubackcolorpopout = eisettingval(Array.BinarySearch(eisettingvar, "topmenubackcolorpopout"))
        topmenubackcolorpopout.Text = eisettingval(Array.BinarySearch(eisettingvar, "topmenubackcolorpopout"))
        If eitopmenubackcolorpopout = "" Then eitopmenubackcolorpopout = "#5CA3DF"
        eiwritefilecontents = eiwritefilecontents + "topmenubackcolorpopout=" + eitopmenubackcolorpopout + vbCrLf

        If eisettingval(Array.BinarySearch(eisettingvar, "topmenupopoutbordercolor")) IsNot Nothing Then eitopmenupopoutbordercolor = eisettingval(Array.BinarySearch(eisettingvar, "topmenupopoutbordercolor"))
        topmenupopoutbordercolor.Text = eisettingval(Array.BinarySearch(eisettingvar, "topmenupopoutbordercolor"))
        If eitopmenupopoutbordercolor = "" Then eitopmenupopoutbordercolor = "black"
        eiwritefilecontents = eiwritefilecontents + "topmenupopoutbordercolor=" + eitopmenupopoutbordercolor + vbCrLf

        If eisettingval(Array.BinarySearch(eisettingvar, "topmenutabsforecolour")) IsNot Nothing Then eitopmenutabsforecolour = eisettingval(Array.BinarySearch(eisettingvar, "topmenutabsforecolour"))
        topmenutabsforecolour.Text = eisettingval(Array.BinarySearch(eisettingvar, "topmenutabsforecolour"))
        If eitopmenutabsforecolour = "" Then eitopmenutabsforecolour = "black"
        eiwritefilecontents = eiwritefilecontents + "topmenutabsforecolour=" + eitopmenutabsforecolour + vbCrLf

        Err.Clear()
        ' The text written is the [Standard] header plus 63 skin keys, and it replaces the whole
        ' file.
        File.WriteAllText(Server.MapPath("eiskin.ini"), eiwritefilecontents)
        ' At this point eisettings.ini has already been rewritten. A failure here leaves only
        ' eiskin.ini and eigradients.ini as they were.
        If Err.Number <> 0 Then GoTo 90


        ' The seed is the general file, not the skin file. Neither holds any gradient key, so all
        ' gradient defaults apply to a new file.
        If My.Computer.FileSystem.FileExists(Server.MapPath("eigradients.ini")) = False Then
            ' If this copy fails, the error is passed over, the next test finds no gradients file,
            ' and the parse is skipped.
            My.Computer.FileSystem.CopyFile(Server.MapPath("eisettings.ini"), Server.MapPath("eigradients.ini"))
        End If

        ' When this test fails, the arrays still hold the skin settings, so every gradient lookup
        ' misses and each gradient setting keeps its earlier value. The write at the end then
        ' creates the file.
        If My.Computer.FileSystem.FileExists(MapPath(".") + "\eigradients.ini") Then

            Err.Clear()
            ' As for the skin file, the Err.Clear just before this read separates a read failure
            ' from a copy failure passed over above.
            eisettings = System.IO.File.ReadAllLines(MapPath(".") + "\eigradients.ini")
            If Err.Number <> 0 Then GoTo 90
            Array.Sort(eisettings)

            ' If eigradients.ini is empty, the arrays still hold the skin settings
            ' parsed above. None of those keys match the gradient keys below.
            If UBound(eisettings) <> -1 Then

                ' ReDim discards the skin settings, which were written just above.
                ReDim eisettingvar(UBound(eisettings))
                ReDim eisettingval(UBound(eisettings))
                Dim tempsplit() As String
                For eix = LBound(eisettings) To UBound(eisettings)

                    tempsplit = eisettings(eix).Split("=")

                    If eisettings(eix).Contains("=") Then
                        eisettingvar(eix) = tempsplit(0)
                        eisettingval(eix) = tempsplit(1)
                        For eiy = LBound(tempsplit) + 2 To UBound(tempsplit)            'Allow the = sign to be part of the setting
                            eisettingval(eix) = eisettingval(eix) + "=" + tempsplit(eiy)
                        Next eiy
                    End If

                Next eix

            End If
        End If

        ' Each bgN group has colour1, colour2, imageheight and imagename keys. The imageheight
        ' keys use 0 as the unset marker, so a stored 0 is replaced by that group's default.
        eiwritefilecontents = "[Standard]" + vbCrLf

        ' The gradients file holds seven groups, bg0 to bg6, of four keys each, so 28 keys in all.
        If eisettingval(Array.BinarySearch(eisettingvar, "bg0colour1")) IsNot Nothing Then eibg0colour1 = eisettingval(Array.BinarySearch(eisettingvar, "bg0colour1"))
        bg0colour1.Text = eisettingval(Array.BinarySearch(eisettingvar, "bg0colour1"))
        If eibg0colour1 = "" Then eibg0colour1 = "#2680ba"
        eiwritefilecontents = eiwritefilecontents + "bg0colour1=" + eibg0colour1 + vbCrLf

        If eisettingval(Array.BinarySearch(eisettingvar, "bg0colour2")) IsNot Nothing Then eibg0colour2 = eisettingval(Array.BinarySearch(eisettingvar, "bg0colour2"))
        bg0colour2.Text = eisettingval(Array.BinarySearch(eisettingvar, "bg0colour2"))
        If eibg0colour2 = "" Then eibg0colour2 = "white"
        eiwritefilecontents = eiwritefilecontents + "bg0colour2=" + eibg0colour2 + vbCrLf

        If eisettingval(Array.BinarySearch(eisettingvar, "bg0imageheight")) IsNot Nothing Then eibg0imageheight = eisettingval(Array.BinarySearch(eisettingvar, "bg0imageheight"))
        bg0imageheight.Text = eisettingval(Array.BinarySearch(eisettingvar, "bg0imageheight"))
        ' A stored 0 becomes 1024.
        If eibg0imageheight = 0 Then eibg0imageheight = 1024
        eiwritefilecontents = eiwritefilecontents & "bg0imageheight=" & eibg0imageheight & vbCrLf

        If eisettingval(Array.BinarySearch(eisettingvar, "bg0imagename")) IsNot Nothing Then eibg0imagename = eisettingval(Array.BinarySearch(eisettingvar, "bg0imagename"))
        bg0imagename.Text = eisettingval(Array.BinarySearch(eisettingvar, "bg0imagename"))
        If eibg0imagename = "" Then eibg0imagename = "images/bg0.png"
        eiwritefilecontents = eiwritefilecontents + "bg0imagename=" + eibg0imagename + vbCrLf

        If eisettingval(Array.BinarySearch(eisettingvar, "bg1colour1")) IsNot Nothing Then eibg1colour1 = eisettingval(Array.BinarySearch(eisettingvar, "bg1colour1"))
        bg1colour1.Text = eisettingval(Array.BinarySearch(eisettingvar, "bg1colour1"))
        If eibg1colour1 = "" Then eibg1colour1 = "#96CBFF"
        eiwritefilecontents = eiwritefilecontents + "bg1colour1=" + eibg1colour1 + vbCrLf

        If eisettingval(Array.BinarySearch(eisettingvar, "bg1colour2")) IsNot Nothing Then eibg1colour2 = eisettingval(Array.BinarySearch(eisettingvar, "bg1colour2"))
        bg1colour2.Text = eisettingval(Array.BinarySearch(eisettingvar, "bg1colour2"))
        If eibg1colour2 = "" Then eibg1colour2 = "#2680ba"
        eiwritefilecontents = eiwritefilecontents + "bg1colour2=" + eibg1colour2 + vbCrLf

        If eisettingval(Array.BinarySearch(eisettingvar, "bg1imageheight")) IsNot Nothing Then eibg1imageheight = eisettingval(Array.BinarySearch(eisettingvar, "bg1imageheight"))
        bg1imageheight.Text = eisettingval(Array.BinarySearch(eisettingvar, "bg1imageheight"))
        ' The height defaults differ by group: a stored 0 becomes 1024 for bg0, 30 for bg1, 21 for
        ' bg2, bg3 and bg4, 600 for bg5 and 400 for bg6.
        If eibg1imageheight = 0 Then eibg1imageheight = 30
        eiwritefilecontents = eiwritefilecontents & "bg1imageheight=" & eibg1imageheight & vbCrLf

        If eisettingval(Array.BinarySearch(eisettingvar, "bg1imagename")) IsNot Nothing Then eibg1imagename = eisettingval(Array.BinarySearch(eisettingvar, "bg1imagename"))
        bg1imagename.Text = eisettingval(Array.BinarySearch(eisettingvar, "bg1imagename"))
        If eibg1imagename = "" Then eibg1imagename = "images/bg1.png"
        eiwritefilecontents = eiwritefilecontents + "bg1imagename=" + eibg1imagename + vbCrLf

        If eisettingval(Array.BinarySearch(eisettingvar, "bg2colour1")) IsNot Nothing Then eibg2colour1 = eisettingval(Array.BinarySearch(eisettingvar, "bg2colour1"))
        bg2colour1.Text = eisettingval(Array.BinarySearch(eisettingvar, "bg2colour1"))
        If eibg2colour1 = "" Then eibg2colour1 = "black"
        eiwritefilecontents = eiwritefilecontents + "bg2colour1=" + eibg2colour1 + vbCrLf

        If eisettingval(Array.BinarySearch(eisettingvar, "bg2colour2")) IsNot Nothing Then eibg2colour2 = eisettingval(Array.BinarySearch(eisettingvar, "bg2colour2"))
        bg2colour2.Text = eisettingval(Array.BinarySearch(eisettingvar, "bg2colour2"))
        If eibg2colour2 = "" Then eibg2colour2 = "black"
        eiwritefilecontents = eiwritefilecontents + "bg2colour2=" + eibg2colour2 + vbCrLf

        ' In this group the image name comes before the height, unlike the others. Lookups are by
        ' key and lines are sorted on reading, so only the written order differs.
        If eisettingval(Array.BinarySearch(eisettingvar, "bg2imagename")) IsNot Nothing Then eibg2imagename = eisettingval(Array.BinarySearch(eisettingvar, "bg2imagename"))
        bg2imagename.Text = eisettingval(Array.BinarySearch(eisettingvar, "bg2imagename"))
        If eibg2imagename = "" Then eibg2imagename = "images/bg2.png"
        eiwritefilecontents = eiwritefilecontents + "bg2imagename=" + eibg2imagename + vbCrLf

        If eisettingval(Array.BinarySearch(eisettingvar, "bg2imageheight")) IsNot Nothing Then eibg2imageheight = eisettingval(Array.BinarySearch(eisettingvar, "bg2imageheight"))
        bg2imageheight.Text = eisettingval(Array.BinarySearch(eisettingvar, "bg2imageheight"))
        If eibg2imageheight = 0 Then eibg2imageheight = 21
        eiwritefilecontents = eiwritefilecontents & "bg2imageheight=" & eibg2imageheight & vbCrLf

        If eisettingval(Array.BinarySearch(eisettingvar, "bg3colour1")) IsNot Nothing Then eibg3colour1 = eisettingval(Array.BinarySearch(eisettingvar, "bg3colour1"))
        bg3colour1.Text = eisettingval(Array.BinarySearch(eisettingvar, "bg3colour1"))
        If eibg3colour1 = "" Then eibg3colour1 = "black"
        eiwritefilecontents = eiwritefilecontents + "bg3colour1=" + eibg3colour1 + vbCrLf

        If eisettingval(Array.BinarySearch(eisettingvar, "bg3colour2")) IsNot Nothing Then eibg3colour2 = eisettingval(Array.BinarySearch(eisettingvar, "bg3colour2"))
        bg3colour2.Text = eisettingval(Array.BinarySearch(eisettingvar, "bg3colour2"))
        If eibg3colour2 = "" Then eibg3colour2 = "#8C0102"
        eiwritefilecontents = eiwritefilecontents + "bg3colour2=" + eibg3colour2 + vbCrLf

        If eisettingval(Array.BinarySearch(eisettingvar, "bg3imageheight")) IsNot Nothing Then eibg3imageheight = eisettingval(Array.BinarySearch(eisettingvar, "bg3imageheight"))
        bg3imageheight.Text = eisettingval(Array.BinarySearch(eisettingvar, "bg3imageheight"))
        If eibg3imageheight = 0 Then eibg3imageheight = 21
        eiwritefilecontents = eiwritefilecontents & "bg3imageheight=" & eibg3imageheight & vbCrLf

        If eisettingval(Array.BinarySearch(eisettingvar, "bg3imagename")) IsNot Nothing Then eibg3imagename = eisettingval(Array.BinarySearch(eisettingvar, "bg3imagename"))
        bg3imagename.Text = eisettingval(Array.BinarySearch(eisettingvar, "bg3imagename"))
        If eibg3imagename = "" Then eibg3imagename = "images/bg3.png"
        eiwritefilecontents = eiwritefilecontents + "bg3imagename=" + eibg3imagename + vbCrLf

        If eisettingval(Array.BinarySearch(eisettingvar, "bg4colour1")) IsNot Nothing Then eibg4colour1 = eisettingval(Array.BinarySearch(eisettingvar, "bg4colour1"))
        bg4colour1.Text = eisettingval(Array.BinarySearch(eisettingvar, "bg4colour1"))
        If eibg4colour1 = "" Then eibg4colour1 = "white"
        eiwritefilecontents = eiwritefilecontents + "bg4colour1=" + eibg4colour1 + vbCrLf

        If eisettingval(Array.BinarySearch(eisettingvar, "bg4colour2")) IsNot Nothing Then eibg4colour2 = eisettingval(Array.BinarySearch(eisettingvar, "bg4colour2"))
        bg4colour2.Text = eisettingval(Array.BinarySearch(eisettingvar, "bg4colour2"))
        If eibg4colour2 = "" Then eibg4colour2 = "white"
        eiwritefilecontents = eiwritefilecontents + "bg4colour2=" + eibg4colour2 + vbCrLf

        If eisettingval(Array.BinarySearch(eisettingvar, "bg4imageheight")) IsNot Nothing Then eibg4imageheight = eisettingval(Array.BinarySearch(eisettingvar, "bg4imageheight"))
        bg4imageheight.Text = eisettingval(Array.BinarySearch(eisettingvar, "bg4imageheight"))
        If eibg4imageheight = 0 Then eibg4imageheight = 21
        eiwritefilecontents = eiwritefilecontents & "bg4imageheight=" & eibg4imageheight & vbCrLf

        If eisettingval(Array.BinarySearch(eisettingvar, "bg4imagename")) IsNot Nothing Then eibg4imagename = eisettingval(Array.BinarySearch(eisettingvar, "bg4imagename"))
        bg4imagename.Text = eisettingval(Array.BinarySearch(eisettingvar, "bg4imagename"))
        If eibg4imagename = "" Then eibg4imagename = "images/bg4.png"
        eiwritefilecontents = eiwritefilecontents + "bg4imagename=" + eibg4imagename + vbCrLf

        If eisettingval(Array.BinarySearch(eisettingvar, "bg5colour1")) IsNot Nothing Then eibg5colour1 = eisettingval(Array.BinarySearch(eisettingvar, "bg5colour1"))
        bg5colour1.Text = eisettingval(Array.BinarySearch(eisettingvar, "bg5colour1"))
        If eibg5colour1 = "" Then eibg5colour1 = "white"
        eiwritefilecontents = eiwritefilecontents + "bg5colour1=" + eibg5colour1 + vbCrLf

        If eisettingval(Array.BinarySearch(eisettingvar, "bg5colour2")) IsNot Nothing Then eibg5colour2 = eisettingval(Array.BinarySearch(eisettingvar, "bg5colour2"))
        bg5colour2.Text = eisettingval(Array.BinarySearch(eisettingvar, "bg5colour2"))
        If eibg5colour2 = "" Then eibg5colour2 = "white"
        eiwritefilecontents = eiwritefilecontents + "bg5colour2=" + eibg5colour2 + vbCrLf

        If eisettingval(Array.BinarySearch(eisettingvar, "bg5imageheight")) IsNot Nothing Then eibg5imageheight = eisettingval(Array.BinarySearch(eisettingvar, "bg5imageheight"))
        bg5imageheight.Text = eisettingval(Array.BinarySearch(eisettingvar, "bg5imageheight"))
        If eibg5imageheight = 0 Then eibg5imageheight = 600
        eiwritefilecontents = eiwritefilecontents & "bg5imageheight=" & eibg5imageheight & vbCrLf

        If eisettingval(Array.BinarySearch(eisettingvar, "bg5imagename")) IsNot Nothing Then eibg5imagename = eisettingval(Array.BinarySearch(eisettingvar, "bg5imagename"))
        bg5imagename.Text = eisettingval(Array.BinarySearch(eisettingvar, "bg5imagename"))
        If eibg5imagename = "" Then eibg5imagename = "images/bg5.png"
        eiwritefilecontents = eiwritefilecontents + "bg5imagename=" + eibg5imagename + vbCrLf

        If eisettingval(Array.BinarySearch(eisettingvar, "bg6colour1")) IsNot Nothing Then eibg6colour1 = eisettingval(Array.BinarySearch(eisettingvar, "bg6colour1"))
        bg6colour1.Text = eisettingval(Array.BinarySearch(eisettingvar, "bg6colour1"))
        If eibg6colour1 = "" Then eibg6colour1 = "#dddddd"
        eiwritefilecontents = eiwritefilecontents + "bg6colour1=" + eibg6colour1 + vbCrLf

        If eisettingval(Array.BinarySearch(eisettingvar, "bg6colour2")) IsNot Nothing Then eibg6colour2 = eisettingval(Array.BinarySearch(eisettingvar, "bg6colour2"))
        bg6colour2.Text = eisettingval(Array.BinarySearch(eisettingvar, "bg6colour2"))
        If eibg6colour2 = "" Then eibg6colour2 = "#dddddd"
        eiwritefilecontents = eiwritefilecontents + "bg6colour2=" + eibg6colour2 + vbCrLf

        If eisettingval(Array.BinarySearch(eisettingvar, "bg6imageheight")) IsNot Nothing Then eibg6imageheight = eisettingval(Array.BinarySearch(eisettingvar, "bg6imageheight"))
        bg6imageheight.Text = eisettingval(Array.BinarySearch(eisettingvar, "bg6imageheight"))
        If eibg6imageheight = 0 Then eibg6imageheight = 400
        eiwritefilecontents = eiwritefilecontents & "bg6imageheight=" & eibg6imageheight & vbCrLf

        If eisettingval(Array.BinarySearch(eisettingvar, "bg6imagename")) IsNot Nothing Then eibg6imagename = eisettingval(Array.BinarySearch(eisettingvar, "bg6imagename"))
        bg6imagename.Text = eisettingval(Array.BinarySearch(eisettingvar, "bg6imagename"))
        If eibg6imagename = "" Then eibg6imagename = "images/bg6.png"
        eiwritefilecontents = eiwritefilecontents + "bg6imagename=" + eibg6imagename + vbCrLf

        Err.Clear()
        ' The gradients file is written last. The general and skin files were replaced before it.
        File.WriteAllText(Server.MapPath("eigradients.ini"), eiwritefilecontents)
        ' A failure here leaves the general and skin files already rewritten and only
        ' eigradients.ini as it was. The error then goes to the caller.
        If Err.Number <> 0 Then GoTo 90


        ' Restores normal error handling. Nothing runs after it in this method, so errors from any
        ' line above other than a failed read or write have already been passed over.
        On Error GoTo 0
        ' Exit Sub keeps a successful run from falling into the block below, which only rethrows a
        ' captured read or write error.
        Exit Sub
90:
        ' Err.GetException gives the exception behind the error that sent control here. It is
        ' taken before the next line because any On Error statement resets the Err object.
        Dim eifileerror As Exception = Err.GetException()
        ' Error trapping must be off before the throw. With Resume Next still active, the Throw
        ' would itself be passed over and the method would simply end.
        On Error GoTo 0
        ' The caller receives the same exception object that ReadAllLines or WriteAllText raised.
        Throw eifileerror

    End Sub
End Class
