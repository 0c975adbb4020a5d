<%@ Page Inherits="eidata" AutoEventWireup="false" %>
<!DOCTYPE html>
<html id="eidefaulthtml" runat="server">
<head id="Head1" runat="server">
    <title id="eititle2" runat="server">Data</title>
    <link id="Link1" runat="server" href="eistyle.css" rel="stylesheet" type="text/css" />
</head>
<body id="eibody2" runat="server">
    <form id="eiform2" runat="server">
        <div id="eihelpdiv1" runat="server">
            <asp:Label ID="eihelptext1" runat="server" />
            <asp:TextBox ID="eihelpbuttoninput1" runat="server" />
            <asp:Button ID="eihelpsubmitbutton1" runat="server" Text="Submit" />
            <asp:Label ID="eihelptextsite1" runat="server" />
        </div>
        <div id="eidataframediv1x" runat="server">
            <asp:Button ID="eidatalistresultslistbutton1" runat="server" Text="List / Grid" />
            <div id="eidataframediv1" runat="server">
                <asp:Repeater ID="eidatalistresultslist1" runat="server">
                    <ItemTemplate>
                        <div class="eidatalistitem"><%# Eval("id") %> <%# Eval("FName") %> <%# Eval("LName") %></div>
                    </ItemTemplate>
                </asp:Repeater>
            </div>
            <div id="eidataframediv2" runat="server">
                <asp:DataGrid ID="eidatalistresultslist2" runat="server" EnableViewState="false" />
            </div>
        </div>
    </form>
</body>
</html>
