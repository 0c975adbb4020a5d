' Declares the eibuild page's controls as protected WithEvents fields: colour and image text boxes
' for a top menu and for seven numbered backgrounds, plus buttons, labels, HTML tables, a radio
' button list and three UpdatePanels. The fields hold no values of their own. ASP.NET assigns each
' one from the markup while it builds the page's control tree, so code that reads them must run
' after that build. A text box's Text shows posted input only once postback data has been loaded.
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls

Partial Class eibuild

    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Each field is filled with the control in eibuild.aspx that has the same ID, so a field and its
    ''' control must be renamed together or the field stays Nothing. WithEvents is what lets handler
    ''' methods use Handles clauses on these fields, and removing it breaks every such clause.
    ''' </summary>
    Protected WithEvents sidewhereamiforecolour As System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' The top menu boxes hold colours and an image setting as plain strings, because TextBox.Text
    ''' is a string, so typed values reach the code unparsed.
    ''' </summary>
    Protected WithEvents tabcolour As System.Web.UI.WebControls.TextBox
    Protected WithEvents topmenuforecolour As System.Web.UI.WebControls.TextBox
    Protected WithEvents topmenubackgroundcolour As System.Web.UI.WebControls.TextBox
    Protected WithEvents topmenubackgroundimage As System.Web.UI.WebControls.TextBox
    Protected WithEvents topmenubackgroundimageorientation As System.Web.UI.WebControls.TextBox
    Protected WithEvents topmenuhoverforecolour As System.Web.UI.WebControls.TextBox
    Protected WithEvents topmenuhoverbackcolour As System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' The two popout colour fields and the border field spell "color" where their neighbours spell
    ''' "colour". Each name must stay as written to match its markup ID.
    ''' </summary>
    Protected WithEvents topmenuforecolorpopout As System.Web.UI.WebControls.TextBox
    Protected WithEvents topmenubackcolorpopout As System.Web.UI.WebControls.TextBox
    Protected WithEvents topmenupopoutbordercolor As System.Web.UI.WebControls.TextBox
    Protected WithEvents topmenutabsforecolour As System.Web.UI.WebControls.TextBox
    Protected WithEvents eibuildtable2 As System.Web.UI.HtmlControls.HtmlTable
    Protected WithEvents eilinkbutton3 As System.Web.UI.WebControls.Button
    ''' <summary>
    ''' Backgrounds are numbered 0 to 6, and each has two colours, an image height and an image
    ''' name, which makes 7 × 4 = 28 text boxes. Adding an eighth background needs four new fields
    ''' and four matching markup controls.
    ''' </summary>
    Protected WithEvents bg0colour1 As System.Web.UI.WebControls.TextBox
    Protected WithEvents bg0colour2 As System.Web.UI.WebControls.TextBox
    Protected WithEvents bg0imageheight As System.Web.UI.WebControls.TextBox
    Protected WithEvents bg0imagename As System.Web.UI.WebControls.TextBox
    Protected WithEvents bg1colour1 As System.Web.UI.WebControls.TextBox
    Protected WithEvents bg1colour2 As System.Web.UI.WebControls.TextBox
    Protected WithEvents bg1imageheight As System.Web.UI.WebControls.TextBox
    Protected WithEvents bg1imagename As System.Web.UI.WebControls.TextBox
    Protected WithEvents bg2colour1 As System.Web.UI.WebControls.TextBox
    Protected WithEvents bg2colour2 As System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' bg2 declares its image name before its height, unlike the other backgrounds. This has no
    ''' effect, because each field is matched by ID, not by position.
    ''' </summary>
    Protected WithEvents bg2imagename As System.Web.UI.WebControls.TextBox
    Protected WithEvents bg2imageheight As System.Web.UI.WebControls.TextBox
    Protected WithEvents bg3colour1 As System.Web.UI.WebControls.TextBox
    Protected WithEvents bg3colour2 As System.Web.UI.WebControls.TextBox
    Protected WithEvents bg3imageheight As System.Web.UI.WebControls.TextBox
    Protected WithEvents bg3imagename As System.Web.UI.WebControls.TextBox
    Protected WithEvents bg4colour1 As System.Web.UI.WebControls.TextBox
    Protected WithEvents bg4colour2 As System.Web.UI.WebControls.TextBox
    Protected WithEvents bg4imageheight As System.Web.UI.WebControls.TextBox
    Protected WithEvents bg4imagename As System.Web.UI.WebControls.TextBox
    Protected WithEvents bg5colour1 As System.Web.UI.WebControls.TextBox
    Protected WithEvents bg5colour2 As System.Web.UI.WebControls.TextBox
    Protected WithEvents bg5imageheight As System.Web.UI.WebControls.TextBox
    Protected WithEvents bg5imagename As System.Web.UI.WebControls.TextBox
    Protected WithEvents bg6colour1 As System.Web.UI.WebControls.TextBox
    Protected WithEvents bg6colour2 As System.Web.UI.WebControls.TextBox
    Protected WithEvents bg6imageheight As System.Web.UI.WebControls.TextBox
    Protected WithEvents bg6imagename As System.Web.UI.WebControls.TextBox
    Protected WithEvents eibuildtable3 As System.Web.UI.HtmlControls.HtmlTable
    Protected WithEvents eibuildsubmitbutton1 As System.Web.UI.WebControls.Button
    Protected WithEvents eibuildupdatepanel2Label1 As System.Web.UI.WebControls.Label
    ''' <summary>
    ''' During a partial postback, only the content inside the UpdatePanel being refreshed is
    ''' re-rendered. A label that shows a result therefore changes on screen only if it sits inside
    ''' that panel.
    ''' </summary>
    Protected WithEvents eibuildupdatepanel2 As System.Web.UI.UpdatePanel
    Protected WithEvents eirestartindexingservice As System.Web.UI.WebControls.Button
    Protected WithEvents eibuildaddintranetcatalog As System.Web.UI.WebControls.Button
    Protected WithEvents eibuildenableindexingfornetloc As System.Web.UI.WebControls.Button
    Protected WithEvents Table1 As System.Web.UI.HtmlControls.HtmlTable
    ''' <summary>
    ''' Label2, Label5, Label3 and Label4 are declared in that order, interleaved with four text
    ''' boxes. Their numbers follow no sequence, so pair each label with its box by markup position,
    ''' not by number.
    ''' </summary>
    Protected WithEvents Label2 As System.Web.UI.WebControls.Label
    Protected WithEvents friendlytextbox As System.Web.UI.WebControls.TextBox
    Protected WithEvents Label5 As System.Web.UI.WebControls.Label
    Protected WithEvents networksharetextbox As System.Web.UI.WebControls.TextBox
    Protected WithEvents Label3 As System.Web.UI.WebControls.Label
    Protected WithEvents usertextbox As System.Web.UI.WebControls.TextBox
    Protected WithEvents Label4 As System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Whether this box masks input depends on the TextMode set in the markup. A box in Password
    ''' mode does not refill its text after a postback.
    ''' </summary>
    Protected WithEvents passwordtextbox As System.Web.UI.WebControls.TextBox
    Protected WithEvents eibuildaddothercatalog As System.Web.UI.WebControls.Button
    Protected WithEvents message1 As System.Web.UI.WebControls.Label
    Protected WithEvents eibuildmanagecatalogstable1 As System.Web.UI.HtmlControls.HtmlTable
    Protected WithEvents eibuildupdatepanel4 As System.Web.UI.UpdatePanel
    ''' <summary>
    ''' The misspelt "eibuil" prefix here, on the label below and on the remove button must match the
    ''' control IDs in the markup exactly. Correcting it in only one place leaves those fields Nothing.
    ''' </summary>
    Protected WithEvents eibuilshowcatalogs As System.Web.UI.WebControls.Button
    Protected WithEvents eibuilshowcatalogsLabel1 As System.Web.UI.WebControls.Label
    ''' <summary>
    ''' When view state is enabled, the list's items and selection persist across postbacks. A later
    ''' request can then read SelectedValue without refilling the list.
    ''' </summary>
    Protected WithEvents eiradiobuttonlist1 As System.Web.UI.WebControls.RadioButtonList
    Protected WithEvents eibuilremovecatalogbutton1 As System.Web.UI.WebControls.Button
    Protected WithEvents eibuildmanagecatalogstable2 As System.Web.UI.HtmlControls.HtmlTable
    Protected WithEvents eibuildupdatepanel3Label1 As System.Web.UI.WebControls.Label
    Protected WithEvents eibuildupdatepanel3 As System.Web.UI.UpdatePanel
    Protected WithEvents eibuildbuild As System.Web.UI.WebControls.Button
    ''' <summary>
    ''' br1 is an HtmlGenericControl, so code can hide it or change its attributes like any other
    ''' server control.
    ''' </summary>
    Protected WithEvents br1 As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents eibuildlockdownntfsandcopytemplate As System.Web.UI.WebControls.Button
    Protected WithEvents eibuildupdate As System.Web.UI.WebControls.Button
    ''' <summary>
    ''' A Label renders its Text without HTML encoding, so any markup placed in eilicensetext1 is
    ''' emitted as HTML.
    ''' </summary>
    Protected WithEvents eilicensetext1 As System.Web.UI.WebControls.Label
    Protected WithEvents eilicensebutton1 As System.Web.UI.WebControls.Button


End Class
