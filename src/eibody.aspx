<%@ Page Inherits="eibody" AutoEventWireup="false" %>
<!DOCTYPE html>
<html id="eibodyhtml1" runat="server">
<head id="eibodyhead1" runat="server">
    <title id="eibodytitle2" runat="server"></title>
    <link href="eistyle.css" rel="stylesheet" type="text/css" />
    <script type="text/javascript" src="eijscript.js"></script>
</head>
<body id="eibodybody1" runat="server">
    <form id="eibodyform1" runat="server" enctype="multipart/form-data">
        <asp:ScriptManager ID="eibodyScriptManager1" runat="server" />
        <div id="eibodydiv1" runat="server">
            <div id="eibodyframediv1" runat="server">
                <asp:Label ID="eibodyframediv1label1" runat="server" />
                <asp:DataGrid ID="eibodyfilelist1" runat="server" />
                <div id="eibodyframethumbsdiv1" runat="server"></div>
                <asp:Panel ID="eibodypanel1" runat="server">
                    <div id="div1" runat="server">
                        <div id="div2" runat="server">Upload a file to this area:</div>
                        <input id="eibodyinput1" type="file" runat="server" />
                        <input id="eibodycheckbox1" type="checkbox" runat="server" />Overwrite an existing file
                        <input id="eibodysubmit1" type="submit" value="Upload" runat="server" />
                        <input id="eibodyrefresh1" type="submit" value="Refresh" runat="server" />
                    </div>
                </asp:Panel>
                <asp:Label ID="eibodysubmitresult1" runat="server" />
            </div>
            <div id="eibodyframediv2" runat="server">
                <iframe id="eibodyframe1" name="eibodyframe1" runat="server" frameborder="0" src='<%# DataBinder.Eval(Session, "[bodyframe1]") %>'></iframe>
            </div>
            <div id="eibardiv1" runat="server">
                <a id="eitimedate1" runat="server"></a>
                <a id="eitrial1" runat="server"></a>
                <asp:Button ID="eisearchbutton1" runat="server" Text="Search" />
                <asp:Button ID="eiareaoptionsbarbutton1" runat="server" Text="Area Options" Visible="false" />
                <asp:Button ID="eionlineguidesbarbutton1" runat="server" Text="Online Guides" Visible="false" />
                <asp:Button ID="eisearchbutton1cats" runat="server" Text="Locations" />
                <asp:TextBox ID="eisearchvalue1" runat="server" />
                <asp:Button ID="eisearchbutton1adv" runat="server" Text="Advanced" />
                <a id="eisupportinfo1" runat="server"></a>
                <a id="eibefolders" runat="server"><img id="Img1" runat="server" alt="Folders" /></a>
            </div>
            <div id="eibardiv2" runat="server" style="display:none">
                <a id="eisearchheading1" runat="server">Advanced Search</a>
                <asp:TextBox ID="eisearchvalue2" runat="server" />
                <asp:DropDownList ID="eisearchdropdownlist1" runat="server">
                    <asp:ListItem Value=" AND ">AND</asp:ListItem>
                    <asp:ListItem Value=" OR ">OR</asp:ListItem>
                </asp:DropDownList>
                <asp:TextBox ID="eisearchvalue3" runat="server" />
                <asp:DropDownList ID="eisearchdropdownlist2" runat="server">
                    <asp:ListItem Value=" AND ">AND</asp:ListItem>
                    <asp:ListItem Value=" OR ">OR</asp:ListItem>
                </asp:DropDownList>
                <asp:TextBox ID="eisearchvalue4" runat="server" />
                <asp:Button ID="eisearchbutton2" runat="server" Text="Search" />
                <asp:Button ID="eisearchbuttonclear" runat="server" Text="Clear" />
                <asp:CheckBox ID="eisearchcheckbox1" runat="server" />
                <a id="eisearchcheckbox1text" runat="server">Search within results</a>
                <asp:Button ID="eisearchbutton3" runat="server" Text="Search" />
                <a id="eisearchdropdownlabel1" runat="server">File type</a>
                <asp:DropDownList ID="eisearchdropdown1" runat="server" />
            </div>
            <div id="eibardiv3" runat="server" style="height:20px; display:none">
                <asp:ListBox ID="eisearchbar3listbox1" runat="server" Rows="1" />
            </div>
            <div id="eibardiv4" runat="server" style="height:200px; display:none">
                <asp:UpdatePanel ID="eisearchupdatepanel1" runat="server">
                    <ContentTemplate>
                        <table id="Table2" runat="server">
                            <tr><td><asp:Label ID="Label3" runat="server" Text="Left frame off" /></td><td><asp:CheckBox ID="CheckBox1" runat="server" /></td></tr>
                            <tr><td><asp:Label ID="Label4" runat="server" Text="File list off" /></td><td><asp:CheckBox ID="CheckBox2" runat="server" /></td></tr>
                            <tr><td><asp:Label ID="Label5" runat="server" Text="Thumbnails on" /></td><td><asp:CheckBox ID="CheckBox3" runat="server" /></td></tr>
                            <tr><td><asp:Label ID="Label6" runat="server" Text="Show upload" /></td><td><asp:CheckBox ID="CheckBox4" runat="server" /></td></tr>
                            <tr><td><asp:Label ID="Label2" runat="server" Text="Redirect in a new window" /></td><td><asp:CheckBox ID="CheckBox5" runat="server" /></td></tr>
                        </table>
                        <table id="Table1" runat="server">
                            <tr><td><asp:Label ID="Label1" runat="server" Text="Redirect to" /></td><td><asp:TextBox ID="textbox1" runat="server" /></td></tr>
                        </table>
                        <table id="Table4" runat="server">
                            <tr><td><asp:Label ID="Label8" runat="server" Text="Upload mail from" /></td><td><asp:TextBox ID="textbox3" runat="server" /></td></tr>
                        </table>
                        <table id="Table3" runat="server">
                            <tr><td><asp:Label ID="Label7" runat="server" Text="Upload mail to" /></td><td><asp:TextBox ID="textbox2" runat="server" /></td></tr>
                        </table>
                        <table id="Table5" runat="server">
                            <tr><td><asp:Button ID="eiadvadminoptionsbarbutton1" runat="server" Text="Admin Options" Visible="false" /><asp:Button ID="eibardiv4applybutton1" runat="server" Text="Apply" /></td></tr>
                        </table>
                    </ContentTemplate>
                </asp:UpdatePanel>
            </div>
        </div>
        <div id="eisupportdiv1" runat="server">
            <div id="eisupportdiv2" runat="server">
                <asp:Label ID="eisupportlabel1" runat="server" />
            </div>
        </div>
        <div id="eihelpdiv1" runat="server">
            <asp:Label ID="eihelptext1" runat="server" />
            <asp:Label ID="eihelptextsite1" runat="server" />
        </div>
        <asp:UpdateProgress ID="eibuildupdateprogress1" runat="server">
            <ProgressTemplate>Please wait...</ProgressTemplate>
        </asp:UpdateProgress>
        <iframe id="_EIBODY" name="_EIBODY" runat="server" frameborder="0"></iframe>
    </form>
</body>
</html>
