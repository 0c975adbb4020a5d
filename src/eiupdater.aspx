<%@ Page Inherits="eiupdater" AutoEventWireup="false" %>
<!DOCTYPE html>
<html id="eidefaulthtml" runat="server">
<head id="Head1" runat="server">
    <title id="eititle1" runat="server">Updater</title>
    <link id="Link1" runat="server" href="eistyle.css" rel="stylesheet" type="text/css" />
</head>
<body id="eibody1" runat="server">
    <form id="eiform1" runat="server">
        <asp:ScriptManager ID="ScriptManager1" runat="server" />
        <asp:UpdatePanel ID="eibuildupdatepanel2" runat="server">
            <ContentTemplate>Updating...</ContentTemplate>
        </asp:UpdatePanel>
        <asp:UpdateProgress ID="eibuildupdateprogress1" runat="server" AssociatedUpdatePanelID="eibuildupdatepanel2">
            <ProgressTemplate>Please wait...</ProgressTemplate>
        </asp:UpdateProgress>
    </form>
</body>
</html>
