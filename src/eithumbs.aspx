<%@ Page Inherits="eithumbs" AutoEventWireup="false" %>
<!DOCTYPE html>
<html id="eidefaulthtml" runat="server">
<head runat="server">
    <title id="eititle1" runat="server"></title>
</head>
<body id="eibody1" runat="server">
    <form id="eiform1" runat="server">
    </form>
</body>
</html>
