<%@ Page Inherits="eierror" AutoEventWireup="false" %>
<!DOCTYPE html>
<html id="eierrorhtml" runat="server">
<head runat="server">
    <title id="eititle1" runat="server">Error</title>
    <link href="eistyle.css" rel="stylesheet" type="text/css" />
</head>
<body id="eierrorbody1" runat="server">
    <form id="eierrorform1" runat="server">
        <div id="eierrordiv1" runat="server">
            <asp:Label ID="eierrorlabel1" runat="server" />
            <div id="licensediv1" runat="server">
                <asp:Label ID="eilicensetext1" runat="server" Text="License: " />
                <asp:TextBox ID="eilicenseinput1" runat="server" Columns="40" />
                <asp:Button ID="eilicensebutton1" runat="server" Text="Update License" />
                <asp:Label ID="eilicensesite1" runat="server" />
            </div>
            <asp:Button ID="eiretrybutton1" runat="server" Text="Retry" />
            <asp:Label ID="eierrorlabel2" runat="server" />
        </div>
    </form>
</body>
</html>
