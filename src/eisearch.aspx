<%@ Page Inherits="eisearch" AutoEventWireup="false" %>
<!DOCTYPE html>
<html id="eidefaulthtml" runat="server">
<head id="Head1" runat="server">
    <title id="eititle2" runat="server">Search</title>
    <link id="Link1" runat="server" href="eistyle.css" rel="stylesheet" type="text/css" />
    <script type="text/javascript" src="eijscript.js"></script>
</head>
<body id="eibody5" runat="server">
    <form id="eiform5" runat="server">
        <asp:ScriptManager ID="ScriptManager1" runat="server" />
        <div id="eiouterdiv1" runat="server">
            <asp:UpdatePanel ID="eisearchupdatepanel1" runat="server"><ContentTemplate>
                <div id="eisearchform1" runat="server">
                    <img id="eisearchimage1" runat="server" src="images/easysearch.bmp" alt="" />
                    <div id="eibardiv1f" runat="server">
                        <asp:TextBox ID="eisearchvalue1f" runat="server" CssClass="stdtextbox" />
                        <asp:Button ID="eisearchbutton1f" runat="server" CssClass="narrowbutton" Text="Search" />
                        <asp:Button ID="eisearchbutton1catsf" runat="server" CssClass="narrowbutton" Text="Areas" />
                        <asp:Button ID="eisearchbutton1advf" runat="server" CssClass="narrowbutton" Text="Advanced" />
                        <asp:Button ID="eiadminoptionsbarbutton1f" runat="server" CssClass="narrowbutton" Text="Admin" Visible="false" />
                        <asp:Button ID="eionlineguidesbarbutton1f" runat="server" CssClass="narrowbutton" Text="Guides" />
                    </div>
                    <div id="eibardiv3f" runat="server" style="display:none; height:20px">
                        <asp:ListBox ID="eisearchbar3listbox1f" runat="server" Rows="1" />
                    </div>
                    <div id="eibardiv2f" runat="server" style="display:none; height:80px">
                        <a id="eisearchheading1" runat="server">Advanced Search</a>
                        <asp:TextBox ID="eisearchvalue2" runat="server" CssClass="stdtextbox" />
                        <asp:DropDownList ID="eisearchdropdownlist1" runat="server" CssClass="stddropdownlist">
                            <asp:ListItem Value="" Text="" />
                            <asp:ListItem Value=" AND " Text="AND" />
                            <asp:ListItem Value=" OR " Text="OR" />
                            <asp:ListItem Value=" AND NOT " Text="AND NOT" />
                        </asp:DropDownList>
                        <asp:TextBox ID="eisearchvalue3" runat="server" CssClass="stdtextbox" />
                        <asp:DropDownList ID="eisearchdropdownlist2" runat="server" CssClass="stddropdownlist">
                            <asp:ListItem Value="" Text="" />
                            <asp:ListItem Value=" AND " Text="AND" />
                            <asp:ListItem Value=" OR " Text="OR" />
                            <asp:ListItem Value=" AND NOT " Text="AND NOT" />
                        </asp:DropDownList>
                        <asp:TextBox ID="eisearchvalue4" runat="server" CssClass="stdtextbox" />
                        <asp:Button ID="eisearchbutton2" runat="server" Text="Build" />
                        <asp:Button ID="eisearchbuttonclear" runat="server" Text="Clear" />
                        <asp:CheckBox ID="eisearchcheckbox1" runat="server" />
                        <a id="eisearchcheckbox1text" runat="server">Search file names and paths</a>
                        <asp:Button ID="eisearchbutton3" runat="server" Text="Phrase" />
                        <a id="eisearchdropdownlabel1" runat="server">File type</a>
                        <asp:DropDownList ID="eisearchdropdown1" runat="server" AutoPostBack="true" CssClass="stddropdownlist" />
                    </div>
                </div>
                <div id="eisearchresultsdiv1" runat="server" visible="false">
                    <asp:Label ID="eisearchresultsdiv1label2" runat="server" />
                    <asp:Button ID="eisearchresultslistbutton1" runat="server" CssClass="midbutton2" Text="Switch to Gridview" />
                    <asp:Label ID="eisearchresultslistdropdownlabel1" runat="server" Text="Results per page" />
                    <asp:DropDownList ID="eisearchresultslistdropdown1" runat="server" AutoPostBack="true" CssClass="stddropdownlist" />
                    <asp:Label ID="eisearchresultslistdropdownlabel3" runat="server" Text="Sort by" />
                    <asp:DropDownList ID="eisearchresultslistdropdown3" runat="server" AutoPostBack="true" CssClass="stddropdownlist" />
                    <asp:Label ID="eisearchresultslistdropdownlabel4" runat="server" Text="File type" />
                    <asp:DropDownList ID="eisearchresultslistdropdown4" runat="server" AutoPostBack="true" CssClass="stddropdownlist" />
                    <asp:Label ID="eisearchresultslistdropdownlabel5" runat="server" Text="Order" />
                    <asp:DropDownList ID="eisearchresultslistdropdown5" runat="server" AutoPostBack="true" CssClass="stddropdownlist" />
                    <asp:Label ID="eisearchresultslistdropdownlabel6" runat="server" Text="Page" />
                    <asp:DropDownList ID="eisearchresultslistdropdown6" runat="server" AutoPostBack="true" CssClass="stddropdownlist" />
                    <asp:LinkButton ID="eisearchresultspageNumsLinkPREV" runat="server" Text="&lt; Previous" Visible="false" />
                    <asp:LinkButton ID="eisearchresultspageNumsLinkNEXT" runat="server" Text="Next &gt;" Visible="false" />
                    <div id="eisearchresultslistdiv1" runat="server" visible="false">
                        <asp:DataGrid ID="eisearchresultslist1" runat="server" />
                    </div>
                    <div id="eisearchresultslistdiv2" runat="server" visible="false">
                        <asp:Repeater ID="eisearchresultslist2" runat="server"><ItemTemplate>
                            <p title="<%# Eval("Pathx") %>">
                                <a href="<%# Eval("Path2", "eidefault.aspx?eiptsi={0}") %>" target="_blank"><%# Eval("FileName") %></a><br />
                                <%# Eval("Characterization") %><br />
                                <a href="<%# Eval("Path2", "eidefault.aspx?dispdir=true&amp;eiptsi={0}") %>" target="_EISEARCH"><%# Eval("Path") %></a>
                                - <%# Eval("Size") %> KB - <%# Eval("Write") %> - Rank <%# Eval("Rank") %>
                            </p>
                        </ItemTemplate></asp:Repeater>
                        <asp:Repeater ID="eisearchresultslist2b" runat="server"><ItemTemplate>
                            <p title="<%# Eval("Pathx") %>">
                                <a href="<%# Eval("Path2", "file:///{0}") %>" target="_blank"><%# Eval("FileName") %></a><br />
                                <%# Eval("Characterization") %><br />
                                <a href="<%# Eval("Path2", "eibody.aspx?dispdir=true&amp;eiptsi=file:///{0}") %>" target="_EISEARCH"><%# Eval("Path") %></a>
                                - <%# Eval("Size") %> KB - <%# Eval("Write") %> - Rank <%# Eval("Rank") %>
                            </p>
                        </ItemTemplate></asp:Repeater>
                    </div>
                    <span id="eisearchresultspageNumsLinkspan2" runat="server">
                        <asp:LinkButton ID="eisearchresultspageNumsLinkPREV2" runat="server" Text="&lt; Previous" Visible="false" />
                        <asp:LinkButton ID="eisearchresultspageNumsLinkNEXT2" runat="server" Text="Next &gt;" Visible="false" />
                    </span>
                </div>
                <div id="eihelpdiv1" runat="server">
                    <asp:Label ID="eihelptext1" runat="server" />
                    <asp:TextBox ID="eihelpbuttoninput1" runat="server" Columns="40" />
                    <asp:Button ID="eihelpsubmitbutton1" runat="server" Text="Update License" />
                    <asp:Label ID="eihelptextsite1" runat="server" />
                </div>
            </ContentTemplate></asp:UpdatePanel>
        </div>
        <asp:UpdateProgress ID="eibuildupdateprogress1" runat="server" AssociatedUpdatePanelID="eisearchupdatepanel1">
            <ProgressTemplate>Searching...</ProgressTemplate>
        </asp:UpdateProgress>
        <div id="_EISEARCH" runat="server"></div>
    </form>
</body>
</html>
