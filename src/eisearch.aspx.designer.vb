Option Strict On
Option Explicit On

Partial Public Class eisearch

    '''<summary>
    '''eititle2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents eititle2 As Global.System.Web.UI.HtmlControls.HtmlTitle

    '''<summary>
    '''Link1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Link1 As Global.System.Web.UI.HtmlControls.HtmlLink

    '''<summary>
    '''Head1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Head1 As Global.System.Web.UI.HtmlControls.HtmlHead

    '''<summary>
    '''ScriptManager1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ScriptManager1 As Global.System.Web.UI.ScriptManager

    '''<summary>
    '''eisearchimage1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents eisearchimage1 As Global.System.Web.UI.HtmlControls.HtmlImage

    '''<summary>
    '''eisearchvalue1f control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents eisearchvalue1f As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''eisearchbutton1f control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents eisearchbutton1f As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''eisearchbutton1catsf control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents eisearchbutton1catsf As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''eisearchbutton1advf control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents eisearchbutton1advf As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''eiadminoptionsbarbutton1f control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents eiadminoptionsbarbutton1f As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''eionlineguidesbarbutton1f control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents eionlineguidesbarbutton1f As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''eibardiv1f control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents eibardiv1f As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''eisearchbar3listbox1f control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents eisearchbar3listbox1f As Global.System.Web.UI.WebControls.ListBox

    '''<summary>
    '''eibardiv3f control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents eibardiv3f As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''eisearchheading1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents eisearchheading1 As Global.System.Web.UI.HtmlControls.HtmlAnchor

    '''<summary>
    '''eisearchvalue2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents eisearchvalue2 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''eisearchdropdownlist1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents eisearchdropdownlist1 As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''eisearchvalue3 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents eisearchvalue3 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''eisearchdropdownlist2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents eisearchdropdownlist2 As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''eisearchvalue4 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents eisearchvalue4 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''eisearchbutton2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents eisearchbutton2 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''eisearchbuttonclear control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents eisearchbuttonclear As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''eisearchcheckbox1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents eisearchcheckbox1 As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''eisearchcheckbox1text control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents eisearchcheckbox1text As Global.System.Web.UI.HtmlControls.HtmlAnchor

    '''<summary>
    '''eisearchbutton3 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents eisearchbutton3 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''eisearchdropdownlabel1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents eisearchdropdownlabel1 As Global.System.Web.UI.HtmlControls.HtmlAnchor

    '''<summary>
    '''eisearchdropdown1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents eisearchdropdown1 As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''eibardiv2f control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents eibardiv2f As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''eisearchform1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents eisearchform1 As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''eisearchresultsdiv1label2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents eisearchresultsdiv1label2 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''eisearchresultslistbutton1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents eisearchresultslistbutton1 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''eisearchresultslistdropdownlabel1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents eisearchresultslistdropdownlabel1 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''eisearchresultslistdropdown1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents eisearchresultslistdropdown1 As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''eisearchresultslistdropdownlabel3 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents eisearchresultslistdropdownlabel3 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''eisearchresultslistdropdown3 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents eisearchresultslistdropdown3 As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''eisearchresultslistdropdownlabel4 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents eisearchresultslistdropdownlabel4 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''eisearchresultslistdropdown4 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents eisearchresultslistdropdown4 As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''eisearchresultslistdropdownlabel5 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents eisearchresultslistdropdownlabel5 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''eisearchresultslistdropdown5 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents eisearchresultslistdropdown5 As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''eisearchresultslistdropdownlabel6 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents eisearchresultslistdropdownlabel6 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''eisearchresultslistdropdown6 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents eisearchresultslistdropdown6 As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''eisearchresultspageNumsLinkPREV control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents eisearchresultspageNumsLinkPREV As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''eisearchresultspageNumsLinkNEXT control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents eisearchresultspageNumsLinkNEXT As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''eisearchresultslist1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents eisearchresultslist1 As Global.System.Web.UI.WebControls.DataGrid

    '''<summary>
    '''eisearchresultslistdiv1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents eisearchresultslistdiv1 As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''eisearchresultslist2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents eisearchresultslist2 As Global.System.Web.UI.WebControls.Repeater

    '''<summary>
    '''eisearchresultslist2b control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents eisearchresultslist2b As Global.System.Web.UI.WebControls.Repeater

    '''<summary>
    '''eisearchresultslistdiv2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents eisearchresultslistdiv2 As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''eisearchresultspageNumsLinkPREV2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents eisearchresultspageNumsLinkPREV2 As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''eisearchresultspageNumsLinkNEXT2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents eisearchresultspageNumsLinkNEXT2 As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''eisearchresultspageNumsLinkspan2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents eisearchresultspageNumsLinkspan2 As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''eisearchresultsdiv1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents eisearchresultsdiv1 As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''eihelptext1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents eihelptext1 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''eihelpbuttoninput1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents eihelpbuttoninput1 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''eihelpsubmitbutton1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents eihelpsubmitbutton1 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''eihelptextsite1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents eihelptextsite1 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''eihelpdiv1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents eihelpdiv1 As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''eisearchupdatepanel1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents eisearchupdatepanel1 As Global.System.Web.UI.UpdatePanel

    '''<summary>
    '''eiouterdiv1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents eiouterdiv1 As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''eibuildupdateprogress1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents eibuildupdateprogress1 As Global.System.Web.UI.UpdateProgress

    '''<summary>
    '''_EISEARCH control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents _EISEARCH As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''eiform5 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents eiform5 As Global.System.Web.UI.HtmlControls.HtmlForm

    '''<summary>
    '''eibody5 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents eibody5 As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''eidefaulthtml control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents eidefaulthtml As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''Profile property.
    '''</summary>
    '''<remarks>
    '''Auto-generated property.
    '''</remarks>
    Protected Shadows ReadOnly Property Profile() As Global.System.Web.Profile.DefaultProfile
        Get
            Return CType(Context.Profile, Global.System.Web.Profile.DefaultProfile)
        End Get
    End Property

    '''<summary>
    '''ApplicationInstance property.
    '''</summary>
    '''<remarks>
    '''Auto-generated property.
    '''</remarks>
    Protected Shadows ReadOnly Property ApplicationInstance() As Global.System.Web.HttpApplication
        Get
            Return CType(Context.ApplicationInstance, Global.System.Web.HttpApplication)
        End Get
    End Property
End Class
