' Declares the fields of the eibuild page: server controls that match the page markup, and private
' values for one request. ASP.NET assigns each Protected WithEvents field from the control whose
' ID equals its name while building the control tree, so these fields are Nothing before that
' point. WithEvents lets methods attach to their events with Handles clauses. Many Dim fields
' reuse a TextBox name with an ei prefix, but the declarations alone do not link the two, so any
' copying between a box and its field has to be written out. A new Page object serves each
' request, so the Dim fields restart at Nothing or zero every time and carry nothing across
' postbacks.
Imports System.Web.UI
Imports Microsoft.VisualBasic
Imports System.Data.OleDb
Imports System.Web
Imports System.Net.Mail
Imports System.DirectoryServices
Imports System.Drawing
Imports System.Web.UI.WebControls

Partial Class eibuild
    Inherits System.Web.UI.Page
#Region " Web Form Designer Generated Code "

    Protected WithEvents eititle1 As System.Web.UI.HtmlControls.HtmlTitle
    ''' <summary>
    ''' ScriptManager1 is the ScriptManager that the UpdatePanel and UpdateProgress fields below
    ''' rely on for partial-page postbacks; ASP.NET allows only one ScriptManager on a page.
    ''' </summary>
    Protected WithEvents ScriptManager1 As System.Web.UI.ScriptManager

    Protected WithEvents eibuildimg1 As System.Web.UI.HtmlControls.HtmlImage
    ''' <summary>
    ''' Although named like a link button, eilinkbutton1 is a Button and so renders as a submit
    ''' input; eilinkbutton2 further down is the same.
    ''' </summary>
    Protected WithEvents eilinkbutton1 As System.Web.UI.WebControls.Button
    ''' <summary>
    ''' The TextBox fields from here on hold their values as strings in Text, so numeric ones such
    ''' as menulevels, resultsperpage, smtpserverport or headerheight reach the code as text and
    ''' must be converted before any arithmetic.
    ''' </summary>
    Protected WithEvents defaultrootpath As System.Web.UI.WebControls.TextBox
    Protected WithEvents directoriestoignore As System.Web.UI.WebControls.TextBox
    Protected WithEvents dontshowsecureitems As System.Web.UI.WebControls.TextBox
    Protected WithEvents filestoignore As System.Web.UI.WebControls.TextBox
    Protected WithEvents filestoincludeinsearchoptions As System.Web.UI.WebControls.TextBox
    Protected WithEvents homemenuitem As System.Web.UI.WebControls.TextBox
    Protected WithEvents imagetypesforthumbs As System.Web.UI.WebControls.TextBox
    Protected WithEvents iprangesallowedtoseebackendfoldersicon As System.Web.UI.WebControls.TextBox
    Protected WithEvents iprangesallowedtoseeeditcolumn As System.Web.UI.WebControls.TextBox
    Protected WithEvents menulevels As System.Web.UI.WebControls.TextBox
    Protected WithEvents treelevels As System.Web.UI.WebControls.TextBox
    Protected WithEvents orderingchar As System.Web.UI.WebControls.TextBox
    Protected WithEvents resultsperpage As System.Web.UI.WebControls.TextBox
    Protected WithEvents searchableareas As System.Web.UI.WebControls.TextBox
    Protected WithEvents secureareasbyloginname As System.Web.UI.WebControls.TextBox
    Protected WithEvents sidemenuexpanddepth As System.Web.UI.WebControls.TextBox
    Protected WithEvents sidewidth As System.Web.UI.WebControls.TextBox
    Protected WithEvents smtpservernameoripaddress As System.Web.UI.WebControls.TextBox
    Protected WithEvents smtpserverport As System.Web.UI.WebControls.TextBox
    Protected WithEvents smtpserverusername As System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' If this box's TextMode is Password, ASP.NET does not write its Text back into the rendered
    ''' page, so after a postback the browser shows it empty even though Text still holds the posted
    ''' value.
    ''' </summary>
    Protected WithEvents smtpserverpassword As System.Web.UI.WebControls.TextBox
    Protected WithEvents titletext As System.Web.UI.WebControls.TextBox
    Protected WithEvents topmenutabson As System.Web.UI.WebControls.TextBox
    Protected WithEvents uncshare As System.Web.UI.WebControls.TextBox
    Protected WithEvents uploadablefiles As System.Web.UI.WebControls.TextBox
    Protected WithEvents useemptyfolders As System.Web.UI.WebControls.TextBox
    Protected WithEvents usersandgroupstoapplymodifyaccesstosecureareas As System.Web.UI.WebControls.TextBox
    Protected WithEvents eibuildtable1 As System.Web.UI.HtmlControls.HtmlTable
    Protected WithEvents eilinkbutton2 As System.Web.UI.WebControls.Button
    Protected WithEvents backgroundcolour As System.Web.UI.WebControls.TextBox
    Protected WithEvents backgroundimage As System.Web.UI.WebControls.TextBox
    Protected WithEvents bodybackgroundcolour As System.Web.UI.WebControls.TextBox
    Protected WithEvents bodybackgroundimage As System.Web.UI.WebControls.TextBox
    Protected WithEvents bodybackgroundimageorientation As System.Web.UI.WebControls.TextBox
    Protected WithEvents defaultfont As System.Web.UI.WebControls.TextBox
    Protected WithEvents defaultfontcolour As System.Web.UI.WebControls.TextBox
    Protected WithEvents defaultfonthovercolour As System.Web.UI.WebControls.TextBox
    Protected WithEvents defaultfontsize As System.Web.UI.WebControls.TextBox
    Protected WithEvents defaultfontweight As System.Web.UI.WebControls.TextBox
    Protected WithEvents defaultfontdecoration As System.Web.UI.WebControls.TextBox
    Protected WithEvents defaultfonthoverdecoration As System.Web.UI.WebControls.TextBox
    Protected WithEvents filelistbackcolour1 As System.Web.UI.WebControls.TextBox
    Protected WithEvents filelistbackcolour2 As System.Web.UI.WebControls.TextBox
    Protected WithEvents filelistcolour As System.Web.UI.WebControls.TextBox
    Protected WithEvents filelistheaderbackgroundcolour As System.Web.UI.WebControls.TextBox
    Protected WithEvents filelistheaderbackgroundimage As System.Web.UI.WebControls.TextBox
    Protected WithEvents filelistheadercolour As System.Web.UI.WebControls.TextBox
    Protected WithEvents filelisthovercolour As System.Web.UI.WebControls.TextBox
    Protected WithEvents frametransparency As System.Web.UI.WebControls.TextBox
    Protected WithEvents genericbackgroundcolour As System.Web.UI.WebControls.TextBox
    Protected WithEvents genericbackgroundimage As System.Web.UI.WebControls.TextBox
    Protected WithEvents headerautosizetologoheight As System.Web.UI.WebControls.TextBox
    Protected WithEvents headerbackgroundcolour As System.Web.UI.WebControls.TextBox
    Protected WithEvents headerbackgroundimage As System.Web.UI.WebControls.TextBox
    Protected WithEvents headerbackgroundimageorientation As System.Web.UI.WebControls.TextBox
    Protected WithEvents headerheight As System.Web.UI.WebControls.TextBox
    Protected WithEvents headertext As System.Web.UI.WebControls.TextBox
    Protected WithEvents headertextcolour As System.Web.UI.WebControls.TextBox
    Protected WithEvents headertextfont As System.Web.UI.WebControls.TextBox
    Protected WithEvents headertextfontsize As System.Web.UI.WebControls.TextBox
    Protected WithEvents headertextfontweight As System.Web.UI.WebControls.TextBox
    Protected WithEvents headertextfromleft As System.Web.UI.WebControls.TextBox
    Protected WithEvents headertextfromtop As System.Web.UI.WebControls.TextBox
    Protected WithEvents logofromleft As System.Web.UI.WebControls.TextBox
    Protected WithEvents logofromtop As System.Web.UI.WebControls.TextBox
    Protected WithEvents logoname As System.Web.UI.WebControls.TextBox
    Protected WithEvents mainbordercolour As System.Web.UI.WebControls.TextBox
    Protected WithEvents menufromleft As System.Web.UI.WebControls.TextBox
    Protected WithEvents nocontentpageforecolour As System.Web.UI.WebControls.TextBox
    Protected WithEvents nocontentpagebackcolour As System.Web.UI.WebControls.TextBox
    Protected WithEvents screenwidth As System.Web.UI.WebControls.TextBox
    Protected WithEvents sidebackgroundcolour As System.Web.UI.WebControls.TextBox
    Protected WithEvents sidebackgroundimage As System.Web.UI.WebControls.TextBox
    Protected WithEvents sidebackgroundimageorientation As System.Web.UI.WebControls.TextBox
    Protected WithEvents sidemenuforecolour As System.Web.UI.WebControls.TextBox
    Protected WithEvents sidemenuhoverforecolour As System.Web.UI.WebControls.TextBox
    Protected WithEvents sidemenuhoverbackcolour As System.Web.UI.WebControls.TextBox
    Protected WithEvents sidemenuselectedforecolour As System.Web.UI.WebControls.TextBox
    Protected WithEvents sidemenuselectedbackcolour As System.Web.UI.WebControls.TextBox

    Protected WithEvents eilicenseinput1 As System.Web.UI.WebControls.TextBox
    Protected WithEvents eilicensesite1 As System.Web.UI.WebControls.Label
    Protected WithEvents eilicensetable1 As System.Web.UI.HtmlControls.HtmlTable
    ''' <summary>
    ''' UpdatePanel1 and the other UpdatePanel fields re-render only their own content on an
    ''' asynchronous postback, so a change made then to a control outside the panels being refreshed
    ''' does not reach the browser.
    ''' </summary>
    Protected WithEvents UpdatePanel1 As System.Web.UI.UpdatePanel
    Protected WithEvents eibuildupdatepanel1Label1 As System.Web.UI.WebControls.Label
    Protected WithEvents eibuildupdatepanel1 As System.Web.UI.UpdatePanel
    Protected WithEvents eibuildlshowlocalbutton As System.Web.UI.WebControls.Button
    ''' <summary>
    ''' Until the user picks an item, SelectedIndex of this RadioButtonList is -1 and SelectedItem
    ''' is Nothing; eibuildlshowldapradiobuttonlist1 behaves the same way.
    ''' </summary>
    Protected WithEvents eibuildlshowlocalradiobuttonlist1 As System.Web.UI.WebControls.RadioButtonList
    Protected WithEvents eibuildladdlocalbutton As System.Web.UI.WebControls.Button
    Protected WithEvents eibuildshowldapbutton As System.Web.UI.WebControls.Button
    Protected WithEvents eibuildlshowldapradiobuttonlist1 As System.Web.UI.WebControls.RadioButtonList
    Protected WithEvents eibuildaddldapbutton As System.Web.UI.WebControls.Button
    Protected WithEvents Table3 As System.Web.UI.HtmlControls.HtmlTable
    Protected WithEvents Label1 As System.Web.UI.WebControls.Label
    Protected WithEvents Button4 As System.Web.UI.WebControls.Button
    Protected WithEvents TextBox1 As System.Web.UI.WebControls.TextBox
    Protected WithEvents Label6 As System.Web.UI.WebControls.Label
    Protected WithEvents Table2 As System.Web.UI.HtmlControls.HtmlTable
    Protected WithEvents UpdatePanel3 As System.Web.UI.UpdatePanel
    Protected WithEvents Label7 As System.Web.UI.WebControls.Label
    Protected WithEvents eibuildupdatepanel5 As System.Web.UI.UpdatePanel
    Protected WithEvents eibuilddiv1 As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents eiouterdiv1 As System.Web.UI.HtmlControls.HtmlGenericControl
    ''' <summary>
    ''' eibuildupdateprogress1 is shown by client script while an asynchronous postback is running
    ''' and hidden again when it completes.
    ''' </summary>
    Protected WithEvents eibuildupdateprogress1 As System.Web.UI.UpdateProgress
    Protected WithEvents eiform1 As System.Web.UI.HtmlControls.HtmlForm
    Protected WithEvents eibody4 As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents eidefaulthtmlx As System.Web.UI.HtmlControls.HtmlGenericControl
#End Region

    Dim eirealpathtoroot As String
    ''' <summary>
    ''' Array fields such as this one are declared without bounds, so each stays Nothing until an
    ''' array is assigned, and reading Length or an element before then throws
    ''' NullReferenceException.
    ''' </summary>
    Dim eifilestoincludeinsearchoptions() As String
    Dim eismtpservernameoripaddress As String
    Dim eiimagetypesforthumbs() As String
    ''' <summary>
    ''' eiresultsperpage is a String array although resultsperpage is a single TextBox, so the box
    ''' text has to be turned into an array before it can be stored here.
    ''' </summary>
    Dim eiresultsperpage() As String
    Dim eismtpserverport As String
    Dim eismtpserverusername As String
    Dim eismtpserverpassword As String
    Dim eititletext As String
    Dim eiheadertext As String
    Dim eiheadertextfromleft As String
    Dim eiheadertextfromtop As String
    ''' <summary>
    ''' Unlike the String fields around it, eiheaderheight is an Integer and starts at 0 each
    ''' request; text from headerheight needs converting first, and CInt throws InvalidCastException
    ''' on non-numeric text such as abc.
    ''' </summary>
    Dim eiheaderheight As Integer
    Dim eiheaderautosizetologoheight As String
    Dim eilogofromleft As String
    Dim eilogofromtop As String
    Dim eilogoname As String
    Dim eitopmenutabson As String
    ''' <summary>
    ''' With no As clause, eihomemenuitem is an Object field, so it accepts any value and calls made
    ''' on it are resolved late, at run time, instead of being checked when compiled.
    ''' </summary>
    Dim eihomemenuitem
    Dim eiscreenwidth As String
    Dim eisidewidth As String
    Dim eiiprangesallowedtoseeeditcolumn As String
    Dim eiiprangesallowedtoseebackendfoldersicon As String

    Dim eidefaultfontcolour As String
    Dim eidefaultfonthovercolour As String
    Dim eiheadertextcolour As String
    ''' <summary>
    ''' The eitopmenu colour fields share no name stem with any TextBox declared above, so unlike
    ''' eidefaultfontcolour and defaultfontcolour, they have no box of matching name to take a value
    ''' from.
    ''' </summary>
    Dim eitopmenuforecolour As String
    Dim eitopmenubackcolour As String
    Dim eitopmenuhoverforecolour As String
    Dim eitopmenuhoverbackcolour As String
    Dim eitopmenuforecolorpopout As String
    Dim eitopmenubackcolorpopout As String
    Dim eitopmenupopoutbordercolor As String

    Dim eitopmenubackgroundcolour As String
    Dim eitopmenubackgroundimage As String
    Dim eigenericbackgroundcolour As String
    Dim eigenericbackgroundimage As String
    Dim eibackgroundcolour As String
    Dim eibackgroundimage As String
    Dim eiheaderbackgroundcolour As String
    Dim eiheaderbackgroundimage As String
    Dim eitopmenubackgroundimageorientation As String
    Dim eiheaderbackgroundimageorientation As String
    Dim eibodybackgroundimageorientation As String
    Dim eisidebackgroundimageorientation As String
    Dim eibodybackgroundcolour As String
    Dim eibodybackgroundimage As String
    Dim eimainbordercolour As String
    Dim eifilelistheaderbackgroundcolour As String
    Dim eifilelistheaderbackgroundimage As String
    Dim eifilelistcolour As String
    Dim eifilelistheadercolour As String
    Dim eifilelisthovercolour As String
    Dim eifilelistbackcolour1 As String
    Dim eifilelistbackcolour2 As String
    Dim eisidebackgroundcolour As String
    Dim eisidebackgroundimage As String
    Dim eisidewhereamiforecolour As String
    Dim eisidemenuforecolour As String
    Dim eisidemenuhoverforecolour As String
    Dim eisidemenuhoverbackcolour As String
    Dim eisidemenuselectedforecolour As String
    Dim eisidemenuselectedbackcolour As String
    Dim eiframetransparency As String
    Dim eitabcolour As String
    Dim einocontentpageforecolour As String
    Dim einocontentpagebackcolour As String
    ''' <summary>
    ''' The eibg0 to eibg6 fields form seven groups of four: two colour strings, an image name, and
    ''' an Integer image height that starts at 0. The order of name and height varies between
    ''' groups, which has no effect, and none of these fields matches a TextBox name.
    ''' </summary>
    Dim eibg0colour1 As String
    Dim eibg0colour2 As String
    Dim eibg0imageheight As Integer
    Dim eibg0imagename As String
    Dim eibg1colour1 As String
    Dim eibg1colour2 As String
    Dim eibg1imageheight As Integer
    Dim eibg1imagename As String
    Dim eibg2colour1 As String
    Dim eibg2colour2 As String
    Dim eibg2imagename As String
    Dim eibg2imageheight As Integer
    Dim eibg3colour1 As String
    Dim eibg3colour2 As String
    Dim eibg3imageheight As Integer
    Dim eibg3imagename As String
    Dim eibg4colour1 As String
    Dim eibg4colour2 As String
    Dim eibg4imagename As String
    Dim eibg4imageheight As Integer
    Dim eibg5colour1 As String
    Dim eibg5colour2 As String
    Dim eibg5imageheight As Integer
    Dim eibg5imagename As String
    Dim eibg6colour1 As String
    Dim eibg6colour2 As String
    Dim eibg6imageheight As Integer
    Dim eibg6imagename As String
    Dim eidefaultfont As String
    Dim eidefaultfontsize As String
    Dim eidefaultfontweight As String
    Dim eidefaultfontdecoration As String
    Dim eidefaultfonthoverdecoration As String
    Dim eiheadertextfont As String
    Dim eiheadertextfontsize As String
    Dim eiheadertextfontweight As String
    ''' <summary>
    ''' eimenulevels and eimenufromleft are Integers that share a stem with the menulevels and
    ''' menufromleft boxes; CInt turns text 3 into 3, while 3.5 rounds to the even neighbour 4 and
    ''' 2.5 to 2.
    ''' </summary>
    Dim eimenulevels As Integer
    Dim eimenufromleft As Integer
    Dim eiorderingchar As String
    Dim eiuseemptyfolders As String
    Dim eidontshowsecureitems As String
    Dim eisidemenuexpanddepth As String
    Dim eidefaultrootpath As String
    Dim eiuncshare As String
    Dim einocontentpagepretext As String
    Dim einocontentpageposttext As String
    ''' <summary>
    ''' Whereas secureareasbyloginname and usersandgroupstoapplymodifyaccesstosecureareas are single
    ''' TextBoxes, these two fields are String arrays, so a list typed into one box has to be split
    ''' into elements before it can be stored here.
    ''' </summary>
    Dim eisecureareasbyloginname() As String
    Dim eiusersandgroupstoapplymodifyaccesstosecureareas() As String

    ''' <summary>
    ''' Likewise, filestoignore, uploadablefiles and directoriestoignore are single boxes while
    ''' these three fields are arrays; until one is assigned, a For Each over it throws
    ''' NullReferenceException instead of running zero times.
    ''' </summary>
    Dim eifilestoignore() As String
    Dim eiuploadablefiles() As String
    Dim eidirectoriestoignore() As String

    Dim eitopmenutabsforecolour As String
    Dim eiwritefilecontents As String
    Dim einouncshareexists As String

    ''' <summary>
    ''' eisettings, eisettingval and eisettingvar are three separate unbounded arrays, and nothing
    ''' in their declarations keeps their lengths equal, so code that reads one at an index taken
    ''' from another must size them together or it throws IndexOutOfRangeException.
    ''' </summary>
    Dim eisettings() As String
    Dim eisettingval() As String
    Dim eisettingvar() As String

    ''' <summary>
    ''' eivirtpath and eirealpath start as Nothing; joining them with &amp; treats Nothing as an
    ''' empty string, but calling a member such as Length or EndsWith on them first throws
    ''' NullReferenceException.
    ''' </summary>
    Dim eivirtpath As String
    Dim eirealpath As String
    Dim eivirtpathtorootitem As String
    Dim eiptsi As String

End Class
