<%@ Page Inherits="eibuild" AutoEventWireup="false" %>
<!DOCTYPE html>
<html id="eidefaulthtmlx" runat="server">
<head runat="server">
    <title id="eititle1" runat="server">Build</title>
    <link href="eistyle.css" rel="stylesheet" type="text/css" />
    <script type="text/javascript" src="eijscript.js"></script>
</head>
<body id="eibody4" runat="server">
    <form id="eiform1" runat="server">
        <asp:ScriptManager ID="ScriptManager1" runat="server" />
        <div id="eiouterdiv1" runat="server">
            <img id="eibuildimg1" runat="server" src="images/easyintranet.bmp" alt="" />
            <div id="eibuilddiv1" runat="server">
                <asp:UpdatePanel ID="eibuildupdatepanel2" runat="server"><ContentTemplate>
                    <asp:Button ID="eilinkbutton1" runat="server" CssClass="stdbutton" Text="Show Standard Options" /><br />
                    <table id="eibuildtable1" runat="server" visible="false">
                        <tr><td>defaultrootpath</td><td><asp:TextBox ID="defaultrootpath" runat="server" Columns="60" /></td></tr>
                        <tr><td>directoriestoignore</td><td><asp:TextBox ID="directoriestoignore" runat="server" Columns="60" /></td></tr>
                        <tr><td>dontshowsecureitems</td><td><asp:TextBox ID="dontshowsecureitems" runat="server" Columns="60" /></td></tr>
                        <tr><td>filestoignore</td><td><asp:TextBox ID="filestoignore" runat="server" Columns="60" /></td></tr>
                        <tr><td>filestoincludeinsearchoptions</td><td><asp:TextBox ID="filestoincludeinsearchoptions" runat="server" Columns="60" /></td></tr>
                        <tr><td>homemenuitem</td><td><asp:TextBox ID="homemenuitem" runat="server" Columns="60" /></td></tr>
                        <tr><td>imagetypesforthumbs</td><td><asp:TextBox ID="imagetypesforthumbs" runat="server" Columns="60" /></td></tr>
                        <tr><td>iprangesallowedtoseebackendfoldersicon</td><td><asp:TextBox ID="iprangesallowedtoseebackendfoldersicon" runat="server" Columns="60" /></td></tr>
                        <tr><td>iprangesallowedtoseeeditcolumn</td><td><asp:TextBox ID="iprangesallowedtoseeeditcolumn" runat="server" Columns="60" /></td></tr>
                        <tr><td>menulevels</td><td><asp:TextBox ID="menulevels" runat="server" Columns="60" /></td></tr>
                        <tr><td>treelevels</td><td><asp:TextBox ID="treelevels" runat="server" Columns="60" /></td></tr>
                        <tr><td>orderingchar</td><td><asp:TextBox ID="orderingchar" runat="server" Columns="60" /></td></tr>
                        <tr><td>resultsperpage</td><td><asp:TextBox ID="resultsperpage" runat="server" Columns="60" /></td></tr>
                        <tr><td>searchableareas</td><td><asp:TextBox ID="searchableareas" runat="server" Columns="60" /></td></tr>
                        <tr><td>secureareasbyloginname</td><td><asp:TextBox ID="secureareasbyloginname" runat="server" Columns="60" /></td></tr>
                        <tr><td>sidemenuexpanddepth</td><td><asp:TextBox ID="sidemenuexpanddepth" runat="server" Columns="60" /></td></tr>
                        <tr><td>smtpservernameoripaddress</td><td><asp:TextBox ID="smtpservernameoripaddress" runat="server" Columns="60" /></td></tr>
                        <tr><td>smtpserverport</td><td><asp:TextBox ID="smtpserverport" runat="server" Columns="60" /></td></tr>
                        <tr><td>smtpserverusername</td><td><asp:TextBox ID="smtpserverusername" runat="server" Columns="60" /></td></tr>
                        <tr><td>smtpserverpassword</td><td><asp:TextBox ID="smtpserverpassword" runat="server" Columns="60" /></td></tr>
                        <tr><td>titletext</td><td><asp:TextBox ID="titletext" runat="server" Columns="60" /></td></tr>
                        <tr><td>topmenutabson</td><td><asp:TextBox ID="topmenutabson" runat="server" Columns="60" /></td></tr>
                        <tr><td>uncshare</td><td><asp:TextBox ID="uncshare" runat="server" Columns="60" /></td></tr>
                        <tr><td>uploadablefiles</td><td><asp:TextBox ID="uploadablefiles" runat="server" Columns="60" /></td></tr>
                        <tr><td>useemptyfolders</td><td><asp:TextBox ID="useemptyfolders" runat="server" Columns="60" /></td></tr>
                        <tr><td>usersandgroupstoapplymodifyaccesstosecureareas</td><td><asp:TextBox ID="usersandgroupstoapplymodifyaccesstosecureareas" runat="server" Columns="60" /></td></tr>
                    </table>
                    <asp:Button ID="eilinkbutton2" runat="server" CssClass="stdbutton" Text="Show Skin Options" /><br />
                    <table id="eibuildtable2" runat="server" visible="false">
                        <tr><td>backgroundcolour</td><td><asp:TextBox ID="backgroundcolour" runat="server" Columns="60" /></td></tr>
                        <tr><td>backgroundimage</td><td><asp:TextBox ID="backgroundimage" runat="server" Columns="60" /></td></tr>
                        <tr><td>bodybackgroundcolour</td><td><asp:TextBox ID="bodybackgroundcolour" runat="server" Columns="60" /></td></tr>
                        <tr><td>bodybackgroundimage</td><td><asp:TextBox ID="bodybackgroundimage" runat="server" Columns="60" /></td></tr>
                        <tr><td>bodybackgroundimageorientation</td><td><asp:TextBox ID="bodybackgroundimageorientation" runat="server" Columns="60" /></td></tr>
                        <tr><td>defaultfont</td><td><asp:TextBox ID="defaultfont" runat="server" Columns="60" /></td></tr>
                        <tr><td>defaultfontcolour</td><td><asp:TextBox ID="defaultfontcolour" runat="server" Columns="60" /></td></tr>
                        <tr><td>defaultfonthovercolour</td><td><asp:TextBox ID="defaultfonthovercolour" runat="server" Columns="60" /></td></tr>
                        <tr><td>defaultfontsize</td><td><asp:TextBox ID="defaultfontsize" runat="server" Columns="60" /></td></tr>
                        <tr><td>defaultfontweight</td><td><asp:TextBox ID="defaultfontweight" runat="server" Columns="60" /></td></tr>
                        <tr><td>defaultfontdecoration</td><td><asp:TextBox ID="defaultfontdecoration" runat="server" Columns="60" /></td></tr>
                        <tr><td>defaultfonthoverdecoration</td><td><asp:TextBox ID="defaultfonthoverdecoration" runat="server" Columns="60" /></td></tr>
                        <tr><td>filelistbackcolour1</td><td><asp:TextBox ID="filelistbackcolour1" runat="server" Columns="60" /></td></tr>
                        <tr><td>filelistbackcolour2</td><td><asp:TextBox ID="filelistbackcolour2" runat="server" Columns="60" /></td></tr>
                        <tr><td>filelistcolour</td><td><asp:TextBox ID="filelistcolour" runat="server" Columns="60" /></td></tr>
                        <tr><td>filelistheaderbackgroundcolour</td><td><asp:TextBox ID="filelistheaderbackgroundcolour" runat="server" Columns="60" /></td></tr>
                        <tr><td>filelistheaderbackgroundimage</td><td><asp:TextBox ID="filelistheaderbackgroundimage" runat="server" Columns="60" /></td></tr>
                        <tr><td>filelistheadercolour</td><td><asp:TextBox ID="filelistheadercolour" runat="server" Columns="60" /></td></tr>
                        <tr><td>filelisthovercolour</td><td><asp:TextBox ID="filelisthovercolour" runat="server" Columns="60" /></td></tr>
                        <tr><td>frametransparency</td><td><asp:TextBox ID="frametransparency" runat="server" Columns="60" /></td></tr>
                        <tr><td>genericbackgroundcolour</td><td><asp:TextBox ID="genericbackgroundcolour" runat="server" Columns="60" /></td></tr>
                        <tr><td>genericbackgroundimage</td><td><asp:TextBox ID="genericbackgroundimage" runat="server" Columns="60" /></td></tr>
                        <tr><td>headerautosizetologoheight</td><td><asp:TextBox ID="headerautosizetologoheight" runat="server" Columns="60" /></td></tr>
                        <tr><td>headerbackgroundcolour</td><td><asp:TextBox ID="headerbackgroundcolour" runat="server" Columns="60" /></td></tr>
                        <tr><td>headerbackgroundimage</td><td><asp:TextBox ID="headerbackgroundimage" runat="server" Columns="60" /></td></tr>
                        <tr><td>headerbackgroundimageorientation</td><td><asp:TextBox ID="headerbackgroundimageorientation" runat="server" Columns="60" /></td></tr>
                        <tr><td>headerheight</td><td><asp:TextBox ID="headerheight" runat="server" Columns="60" /></td></tr>
                        <tr><td>headertext</td><td><asp:TextBox ID="headertext" runat="server" Columns="60" /></td></tr>
                        <tr><td>headertextcolour</td><td><asp:TextBox ID="headertextcolour" runat="server" Columns="60" /></td></tr>
                        <tr><td>headertextfont</td><td><asp:TextBox ID="headertextfont" runat="server" Columns="60" /></td></tr>
                        <tr><td>headertextfontsize</td><td><asp:TextBox ID="headertextfontsize" runat="server" Columns="60" /></td></tr>
                        <tr><td>headertextfontweight</td><td><asp:TextBox ID="headertextfontweight" runat="server" Columns="60" /></td></tr>
                        <tr><td>headertextfromleft</td><td><asp:TextBox ID="headertextfromleft" runat="server" Columns="60" /></td></tr>
                        <tr><td>headertextfromtop</td><td><asp:TextBox ID="headertextfromtop" runat="server" Columns="60" /></td></tr>
                        <tr><td>logofromleft</td><td><asp:TextBox ID="logofromleft" runat="server" Columns="60" /></td></tr>
                        <tr><td>logofromtop</td><td><asp:TextBox ID="logofromtop" runat="server" Columns="60" /></td></tr>
                        <tr><td>logoname</td><td><asp:TextBox ID="logoname" runat="server" Columns="60" /></td></tr>
                        <tr><td>mainbordercolour</td><td><asp:TextBox ID="mainbordercolour" runat="server" Columns="60" /></td></tr>
                        <tr><td>menufromleft</td><td><asp:TextBox ID="menufromleft" runat="server" Columns="60" /></td></tr>
                        <tr><td>nocontentpagebackcolour</td><td><asp:TextBox ID="nocontentpagebackcolour" runat="server" Columns="60" /></td></tr>
                        <tr><td>nocontentpageforecolour</td><td><asp:TextBox ID="nocontentpageforecolour" runat="server" Columns="60" /></td></tr>
                        <tr><td>screenwidth</td><td><asp:TextBox ID="screenwidth" runat="server" Columns="60" /></td></tr>
                        <tr><td>sidebackgroundcolour</td><td><asp:TextBox ID="sidebackgroundcolour" runat="server" Columns="60" /></td></tr>
                        <tr><td>sidebackgroundimage</td><td><asp:TextBox ID="sidebackgroundimage" runat="server" Columns="60" /></td></tr>
                        <tr><td>sidebackgroundimageorientation</td><td><asp:TextBox ID="sidebackgroundimageorientation" runat="server" Columns="60" /></td></tr>
                        <tr><td>sidemenuforecolour</td><td><asp:TextBox ID="sidemenuforecolour" runat="server" Columns="60" /></td></tr>
                        <tr><td>sidemenuhoverforecolour</td><td><asp:TextBox ID="sidemenuhoverforecolour" runat="server" Columns="60" /></td></tr>
                        <tr><td>sidemenuhoverbackcolour</td><td><asp:TextBox ID="sidemenuhoverbackcolour" runat="server" Columns="60" /></td></tr>
                        <tr><td>sidemenuselectedforecolour</td><td><asp:TextBox ID="sidemenuselectedforecolour" runat="server" Columns="60" /></td></tr>
                        <tr><td>sidemenuselectedbackcolour</td><td><asp:TextBox ID="sidemenuselectedbackcolour" runat="server" Columns="60" /></td></tr>
                        <tr><td>sidewhereamiforecolour</td><td><asp:TextBox ID="sidewhereamiforecolour" runat="server" Columns="60" /></td></tr>
                        <tr><td>sidewidth</td><td><asp:TextBox ID="sidewidth" runat="server" Columns="60" /></td></tr>
                        <tr><td>tabcolour</td><td><asp:TextBox ID="tabcolour" runat="server" Columns="60" /></td></tr>
                        <tr><td>topmenuforecolour</td><td><asp:TextBox ID="topmenuforecolour" runat="server" Columns="60" /></td></tr>
                        <tr><td>topmenubackgroundcolour</td><td><asp:TextBox ID="topmenubackgroundcolour" runat="server" Columns="60" /></td></tr>
                        <tr><td>topmenubackgroundimage</td><td><asp:TextBox ID="topmenubackgroundimage" runat="server" Columns="60" /></td></tr>
                        <tr><td>topmenubackgroundimageorientation</td><td><asp:TextBox ID="topmenubackgroundimageorientation" runat="server" Columns="60" /></td></tr>
                        <tr><td>topmenuhoverforecolour</td><td><asp:TextBox ID="topmenuhoverforecolour" runat="server" Columns="60" /></td></tr>
                        <tr><td>topmenuhoverbackcolour</td><td><asp:TextBox ID="topmenuhoverbackcolour" runat="server" Columns="60" /></td></tr>
                        <tr><td>topmenuforecolorpopout</td><td><asp:TextBox ID="topmenuforecolorpopout" runat="server" Columns="60" /></td></tr>
                        <tr><td>topmenubackcolorpopout</td><td><asp:TextBox ID="topmenubackcolorpopout" runat="server" Columns="60" /></td></tr>
                        <tr><td>topmenupopoutbordercolor</td><td><asp:TextBox ID="topmenupopoutbordercolor" runat="server" Columns="60" /></td></tr>
                        <tr><td>topmenutabsforecolour</td><td><asp:TextBox ID="topmenutabsforecolour" runat="server" Columns="60" /></td></tr>
                    </table>
                    <asp:Button ID="eilinkbutton3" runat="server" CssClass="stdbutton" Text="Show Gradient Creator Options" /><br />
                    <table id="eibuildtable3" runat="server" visible="false">
                        <tr><td>bg0colour1</td><td><asp:TextBox ID="bg0colour1" runat="server" Columns="60" /></td></tr>
                        <tr><td>bg0colour2</td><td><asp:TextBox ID="bg0colour2" runat="server" Columns="60" /></td></tr>
                        <tr><td>bg0imageheight</td><td><asp:TextBox ID="bg0imageheight" runat="server" Columns="60" /></td></tr>
                        <tr><td>bg0imagename</td><td><asp:TextBox ID="bg0imagename" runat="server" Columns="60" /></td></tr>
                        <tr><td>bg1colour1</td><td><asp:TextBox ID="bg1colour1" runat="server" Columns="60" /></td></tr>
                        <tr><td>bg1colour2</td><td><asp:TextBox ID="bg1colour2" runat="server" Columns="60" /></td></tr>
                        <tr><td>bg1imageheight</td><td><asp:TextBox ID="bg1imageheight" runat="server" Columns="60" /></td></tr>
                        <tr><td>bg1imagename</td><td><asp:TextBox ID="bg1imagename" runat="server" Columns="60" /></td></tr>
                        <tr><td>bg2colour1</td><td><asp:TextBox ID="bg2colour1" runat="server" Columns="60" /></td></tr>
                        <tr><td>bg2colour2</td><td><asp:TextBox ID="bg2colour2" runat="server" Columns="60" /></td></tr>
                        <tr><td>bg2imageheight</td><td><asp:TextBox ID="bg2imageheight" runat="server" Columns="60" /></td></tr>
                        <tr><td>bg2imagename</td><td><asp:TextBox ID="bg2imagename" runat="server" Columns="60" /></td></tr>
                        <tr><td>bg3colour1</td><td><asp:TextBox ID="bg3colour1" runat="server" Columns="60" /></td></tr>
                        <tr><td>bg3colour2</td><td><asp:TextBox ID="bg3colour2" runat="server" Columns="60" /></td></tr>
                        <tr><td>bg3imageheight</td><td><asp:TextBox ID="bg3imageheight" runat="server" Columns="60" /></td></tr>
                        <tr><td>bg3imagename</td><td><asp:TextBox ID="bg3imagename" runat="server" Columns="60" /></td></tr>
                        <tr><td>bg4colour1</td><td><asp:TextBox ID="bg4colour1" runat="server" Columns="60" /></td></tr>
                        <tr><td>bg4colour2</td><td><asp:TextBox ID="bg4colour2" runat="server" Columns="60" /></td></tr>
                        <tr><td>bg4imageheight</td><td><asp:TextBox ID="bg4imageheight" runat="server" Columns="60" /></td></tr>
                        <tr><td>bg4imagename</td><td><asp:TextBox ID="bg4imagename" runat="server" Columns="60" /></td></tr>
                        <tr><td>bg5colour1</td><td><asp:TextBox ID="bg5colour1" runat="server" Columns="60" /></td></tr>
                        <tr><td>bg5colour2</td><td><asp:TextBox ID="bg5colour2" runat="server" Columns="60" /></td></tr>
                        <tr><td>bg5imageheight</td><td><asp:TextBox ID="bg5imageheight" runat="server" Columns="60" /></td></tr>
                        <tr><td>bg5imagename</td><td><asp:TextBox ID="bg5imagename" runat="server" Columns="60" /></td></tr>
                        <tr><td>bg6colour1</td><td><asp:TextBox ID="bg6colour1" runat="server" Columns="60" /></td></tr>
                        <tr><td>bg6colour2</td><td><asp:TextBox ID="bg6colour2" runat="server" Columns="60" /></td></tr>
                        <tr><td>bg6imageheight</td><td><asp:TextBox ID="bg6imageheight" runat="server" Columns="60" /></td></tr>
                        <tr><td>bg6imagename</td><td><asp:TextBox ID="bg6imagename" runat="server" Columns="60" /></td></tr>
                    </table>
                    <asp:Button ID="eibuildsubmitbutton1" runat="server" CssClass="stdbutton" Text="Save" />
                    <asp:Label ID="eibuildupdatepanel2Label1" runat="server" />
                </ContentTemplate></asp:UpdatePanel>
                <asp:UpdatePanel ID="eibuildupdatepanel3" runat="server"><ContentTemplate>
                    <table id="eibuildmanagecatalogstable2" runat="server">
                        <tr><td>
                            <asp:Button ID="eirestartindexingservice" runat="server" CssClass="stdbutton" Text="Restart Indexing Service" />
                            <asp:Button ID="eibuildaddintranetcatalog" runat="server" CssClass="stdbutton" Text="Add Intranet Catalog" />
                            <asp:Button ID="eibuildenableindexingfornetloc" runat="server" CssClass="stdbutton" Text="Add Indexing for Network Location" />
                            <asp:Label ID="eibuildupdatepanel3Label1" runat="server" />
                        </td></tr>
                    </table>
                    <asp:UpdatePanel ID="eibuildupdatepanel4" runat="server" Visible="false"><ContentTemplate>
                        <table id="Table1" runat="server">
                            <tr><td><asp:Label ID="Label2" runat="server" Text="Friendly Name" /></td><td><asp:TextBox ID="friendlytextbox" runat="server" /></td></tr>
                            <tr><td><asp:Label ID="Label5" runat="server" Text="Network Share" /></td><td><asp:TextBox ID="networksharetextbox" runat="server" /></td></tr>
                            <tr><td><asp:Label ID="Label3" runat="server" Text="User" /></td><td><asp:TextBox ID="usertextbox" runat="server" /></td></tr>
                            <tr><td><asp:Label ID="Label4" runat="server" Text="Password" /></td><td><asp:TextBox ID="passwordtextbox" runat="server" /></td></tr>
                            <tr><td><asp:Button ID="eibuildaddothercatalog" runat="server" CssClass="stdbutton" Text="Add Catalog" /></td><td><asp:Label ID="message1" runat="server" /></td></tr>
                        </table>
                    </ContentTemplate></asp:UpdatePanel>
                    <table id="eibuildmanagecatalogstable1" runat="server">
                        <tr><td>
                            <asp:Button ID="eibuilshowcatalogs" runat="server" CssClass="stdbutton" Text="Show Indexed Locations" />
                            <asp:Label ID="eibuilshowcatalogsLabel1" runat="server" Visible="false" />
                            <asp:RadioButtonList ID="eiradiobuttonlist1" runat="server" AutoPostBack="true" Visible="false" />
                            <asp:Button ID="eibuilremovecatalogbutton1" runat="server" CssClass="stdbutton" Text="Remove" Visible="false" />
                        </td></tr>
                    </table>
                </ContentTemplate></asp:UpdatePanel>
                <asp:UpdatePanel ID="eibuildupdatepanel1" runat="server"><ContentTemplate>
                    <asp:Button ID="eibuildbuild" runat="server" CssClass="stdbutton" Text="Build" />
                    <br id="br1" runat="server" />
                    <asp:Button ID="eibuildlockdownntfsandcopytemplate" runat="server" CssClass="widebutton" Text="Lock down NTFS and copy template" />
                    <asp:Button ID="eibuildupdate" runat="server" CssClass="stdbutton" Text="Update" />
                    <asp:Label ID="eibuildupdatepanel1Label1" runat="server" />
                </ContentTemplate></asp:UpdatePanel>
                <asp:UpdatePanel ID="eibuildupdatepanel5" runat="server"><ContentTemplate>
                    <asp:UpdatePanel ID="UpdatePanel1" runat="server"><ContentTemplate>
                        <table id="eilicensetable1" runat="server">
                            <tr><td>
                                <asp:Label ID="eilicensetext1" runat="server" Text="License: " />
                                <asp:TextBox ID="eilicenseinput1" runat="server" Columns="40" />
                                <asp:Button ID="eilicensebutton1" runat="server" CssClass="stdbutton" Text="Update License" />
                                <asp:Label ID="eilicensesite1" runat="server" />
                            </td></tr>
                        </table>
                    </ContentTemplate></asp:UpdatePanel>
                    <asp:UpdatePanel ID="UpdatePanel3" runat="server" Visible="false"><ContentTemplate>
                        <table id="Table2" runat="server">
                            <tr><td>
                                <asp:Button ID="eibuildlshowlocalbutton" runat="server" />
                                <asp:RadioButtonList ID="eibuildlshowlocalradiobuttonlist1" runat="server" />
                                <asp:Button ID="eibuildladdlocalbutton" runat="server" />
                                <asp:Button ID="eibuildshowldapbutton" runat="server" />
                                <asp:RadioButtonList ID="eibuildlshowldapradiobuttonlist1" runat="server" />
                                <asp:Button ID="eibuildaddldapbutton" runat="server" />
                            </td></tr>
                        </table>
                        <table id="Table3" runat="server">
                            <tr><td>
                                <asp:Label ID="Label1" runat="server" />
                                <asp:TextBox ID="TextBox1" runat="server" />
                                <asp:Button ID="Button4" runat="server" />
                                <asp:Label ID="Label6" runat="server" />
                                <asp:Label ID="Label7" runat="server" />
                            </td></tr>
                        </table>
                    </ContentTemplate></asp:UpdatePanel>
                </ContentTemplate></asp:UpdatePanel>
            </div>
        </div>
        <asp:UpdateProgress ID="eibuildupdateprogress1" runat="server">
            <ProgressTemplate><div id="eibuildupdateprogressdiv2"></div><div id="eibuildupdateprogressdiv1">Please wait...</div></ProgressTemplate>
        </asp:UpdateProgress>
    </form>
</body>
</html>
