Partial Public Class eierror

    '''<summary>
    '''eititle1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents eititle1 As Global.System.Web.UI.HtmlControls.HtmlTitle

    '''<summary>
    '''eierrorlabel1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents eierrorlabel1 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''eilicensetext1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents eilicensetext1 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''eilicensebutton1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents eilicensebutton1 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''eilicenseinput1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents eilicenseinput1 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''eilicensesite1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents eilicensesite1 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''licensediv1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents licensediv1 As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''eiretrybutton1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents eiretrybutton1 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''eierrorlabel2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents eierrorlabel2 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''eierrordiv1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents eierrordiv1 As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''eierrorform1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents eierrorform1 As Global.System.Web.UI.HtmlControls.HtmlForm

    '''<summary>
    '''eierrorbody1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents eierrorbody1 As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''eierrorhtml control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents eierrorhtml As Global.System.Web.UI.HtmlControls.HtmlGenericControl
End Class
