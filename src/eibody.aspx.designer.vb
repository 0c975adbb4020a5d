Partial Public Class eibody

    '''<summary>
    '''eibodytitle2 control.
    '''</summary>
    Protected WithEvents eibodytitle2 As Global.System.Web.UI.HtmlControls.HtmlTitle

    '''<summary>
    '''eibodyhead1 control.
    '''</summary>
    Protected WithEvents eibodyhead1 As Global.System.Web.UI.HtmlControls.HtmlHead

    '''<summary>
    '''eibodyScriptManager1 control.
    '''</summary>
    Protected WithEvents eibodyScriptManager1 As Global.System.Web.UI.ScriptManager

    '''<summary>
    '''eibodyframediv1label1 control.
    '''</summary>
    Protected WithEvents eibodyframediv1label1 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''eibodyfilelist1 control.
    '''</summary>
    Protected WithEvents eibodyfilelist1 As Global.System.Web.UI.WebControls.DataGrid

    '''<summary>
    '''eibodyframethumbsdiv1 control.
    '''</summary>
    Protected WithEvents eibodyframethumbsdiv1 As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''div2 control.
    '''</summary>
    Protected WithEvents div2 As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''eibodyinput1 control.
    '''</summary>
    Protected WithEvents eibodyinput1 As Global.System.Web.UI.HtmlControls.HtmlInputFile

    '''<summary>
    '''eibodycheckbox1 control.
    '''</summary>
    Protected WithEvents eibodycheckbox1 As Global.System.Web.UI.HtmlControls.HtmlInputCheckBox

    '''<summary>
    '''eibodysubmit1 control.
    '''</summary>
    Protected WithEvents eibodysubmit1 As Global.System.Web.UI.HtmlControls.HtmlInputSubmit

    '''<summary>
    '''eibodyrefresh1 control.
    '''</summary>
    Protected WithEvents eibodyrefresh1 As Global.System.Web.UI.HtmlControls.HtmlInputSubmit

    '''<summary>
    '''div1 control.
    '''</summary>
    Protected WithEvents div1 As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''eibodypanel1 control.
    '''</summary>
    Protected WithEvents eibodypanel1 As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''eibodysubmitresult1 control.
    '''</summary>
    Protected WithEvents eibodysubmitresult1 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''eibodyframediv1 control.
    '''</summary>
    Protected WithEvents eibodyframediv1 As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''eibodyframe1 control.
    '''</summary>
    Protected WithEvents eibodyframe1 As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''eibodyframediv2 control.
    '''</summary>
    Protected WithEvents eibodyframediv2 As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''eitimedate1 control.
    '''</summary>
    Protected WithEvents eitimedate1 As Global.System.Web.UI.HtmlControls.HtmlAnchor

    '''<summary>
    '''eitrial1 control.
    '''</summary>
    Protected WithEvents eitrial1 As Global.System.Web.UI.HtmlControls.HtmlAnchor

    '''<summary>
    '''eisearchbutton1 control.
    '''</summary>
    Protected WithEvents eisearchbutton1 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''eiareaoptionsbarbutton1 control.
    '''</summary>
    Protected WithEvents eiareaoptionsbarbutton1 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''eionlineguidesbarbutton1 control.
    '''</summary>
    Protected WithEvents eionlineguidesbarbutton1 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''eisearchbutton1cats control.
    '''</summary>
    Protected WithEvents eisearchbutton1cats As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''eisearchvalue1 control.
    '''</summary>
    Protected WithEvents eisearchvalue1 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''eisearchbutton1adv control.
    '''</summary>
    Protected WithEvents eisearchbutton1adv As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''eisupportinfo1 control.
    '''</summary>
    Protected WithEvents eisupportinfo1 As Global.System.Web.UI.HtmlControls.HtmlAnchor

    '''<summary>
    '''Img1 control.
    '''</summary>
    Protected WithEvents Img1 As Global.System.Web.UI.HtmlControls.HtmlImage

    '''<summary>
    '''eibefolders control.
    '''</summary>
    Protected WithEvents eibefolders As Global.System.Web.UI.HtmlControls.HtmlAnchor

    '''<summary>
    '''eibardiv1 control.
    '''</summary>
    Protected WithEvents eibardiv1 As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''eisearchheading1 control.
    '''</summary>
    Protected WithEvents eisearchheading1 As Global.System.Web.UI.HtmlControls.HtmlAnchor

    '''<summary>
    '''eisearchvalue2 control.
    '''</summary>
    Protected WithEvents eisearchvalue2 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''eisearchdropdownlist1 control.
    '''</summary>
    Protected WithEvents eisearchdropdownlist1 As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''eisearchvalue3 control.
    '''</summary>
    Protected WithEvents eisearchvalue3 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''eisearchdropdownlist2 control.
    '''</summary>
    Protected WithEvents eisearchdropdownlist2 As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''eisearchvalue4 control.
    '''</summary>
    Protected WithEvents eisearchvalue4 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''eisearchbutton2 control.
    '''</summary>
    Protected WithEvents eisearchbutton2 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''eisearchbuttonclear control.
    '''</summary>
    Protected WithEvents eisearchbuttonclear As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''eisearchcheckbox1 control.
    '''</summary>
    Protected WithEvents eisearchcheckbox1 As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''eisearchcheckbox1text control.
    '''</summary>
    Protected WithEvents eisearchcheckbox1text As Global.System.Web.UI.HtmlControls.HtmlAnchor

    '''<summary>
    '''eisearchbutton3 control.
    '''</summary>
    Protected WithEvents eisearchbutton3 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''eisearchdropdownlabel1 control.
    '''</summary>
    Protected WithEvents eisearchdropdownlabel1 As Global.System.Web.UI.HtmlControls.HtmlAnchor

    '''<summary>
    '''eisearchdropdown1 control.
    '''</summary>
    Protected WithEvents eisearchdropdown1 As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''eibardiv2 control.
    '''</summary>
    Protected WithEvents eibardiv2 As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''eisearchbar3listbox1 control.
    '''</summary>
    Protected WithEvents eisearchbar3listbox1 As Global.System.Web.UI.WebControls.ListBox

    '''<summary>
    '''eibardiv3 control.
    '''</summary>
    Protected WithEvents eibardiv3 As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''Label3 control.
    '''</summary>
    Protected WithEvents Label3 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''CheckBox1 control.
    '''</summary>
    Protected WithEvents CheckBox1 As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''Label4 control.
    '''</summary>
    Protected WithEvents Label4 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''CheckBox2 control.
    '''</summary>
    Protected WithEvents CheckBox2 As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''Label5 control.
    '''</summary>
    Protected WithEvents Label5 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''CheckBox3 control.
    '''</summary>
    Protected WithEvents CheckBox3 As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''Label6 control.
    '''</summary>
    Protected WithEvents Label6 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''CheckBox4 control.
    '''</summary>
    Protected WithEvents CheckBox4 As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''Label2 control.
    '''</summary>
    Protected WithEvents Label2 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''CheckBox5 control.
    '''</summary>
    Protected WithEvents CheckBox5 As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''Table2 control.
    '''</summary>
    Protected WithEvents Table2 As Global.System.Web.UI.HtmlControls.HtmlTable

    '''<summary>
    '''Label1 control.
    '''</summary>
    Protected WithEvents Label1 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''textbox1 control.
    '''</summary>
    Protected WithEvents textbox1 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Table1 control.
    '''</summary>
    Protected WithEvents Table1 As Global.System.Web.UI.HtmlControls.HtmlTable

    '''<summary>
    '''Label8 control.
    '''</summary>
    Protected WithEvents Label8 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''textbox3 control.
    '''</summary>
    Protected WithEvents textbox3 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Table4 control.
    '''</summary>
    Protected WithEvents Table4 As Global.System.Web.UI.HtmlControls.HtmlTable

    '''<summary>
    '''Label7 control.
    '''</summary>
    Protected WithEvents Label7 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''textbox2 control.
    '''</summary>
    Protected WithEvents textbox2 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Table3 control.
    '''</summary>
    Protected WithEvents Table3 As Global.System.Web.UI.HtmlControls.HtmlTable

    '''<summary>
    '''eiadvadminoptionsbarbutton1 control.
    '''</summary>
    Protected WithEvents eiadvadminoptionsbarbutton1 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''eibardiv4applybutton1 control.
    '''</summary>
    Protected WithEvents eibardiv4applybutton1 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''Table5 control.
    '''</summary>
    Protected WithEvents Table5 As Global.System.Web.UI.HtmlControls.HtmlTable

    '''<summary>
    '''eisearchupdatepanel1 control.
    '''</summary>
    Protected WithEvents eisearchupdatepanel1 As Global.System.Web.UI.UpdatePanel

    '''<summary>
    '''eibardiv4 control.
    '''</summary>
    Protected WithEvents eibardiv4 As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''eibodydiv1 control.
    '''</summary>
    Protected WithEvents eibodydiv1 As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''eisupportlabel1 control.
    '''</summary>
    Protected WithEvents eisupportlabel1 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''eisupportdiv2 control.
    '''</summary>
    Protected WithEvents eisupportdiv2 As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''eisupportdiv1 control.
    '''</summary>
    Protected WithEvents eisupportdiv1 As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''eihelptext1 control.
    '''</summary>
    Protected WithEvents eihelptext1 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''eihelptextsite1 control.
    '''</summary>
    Protected WithEvents eihelptextsite1 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''eihelpdiv1 control.
    '''</summary>
    Protected WithEvents eihelpdiv1 As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''eibuildupdateprogress1 control.
    '''</summary>
    Protected WithEvents eibuildupdateprogress1 As Global.System.Web.UI.UpdateProgress

    '''<summary>
    '''_EIBODY control.
    '''</summary>
    Protected WithEvents _EIBODY As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''eibodyform1 control.
    '''</summary>
    Protected WithEvents eibodyform1 As Global.System.Web.UI.HtmlControls.HtmlForm

    '''<summary>
    '''eibodybody1 control.
    '''</summary>
    Protected WithEvents eibodybody1 As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''eibodyhtml1 control.
    '''</summary>
    Protected WithEvents eibodyhtml1 As Global.System.Web.UI.HtmlControls.HtmlGenericControl

End Class
