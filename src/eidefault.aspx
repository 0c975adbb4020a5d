<%@ Page Inherits="eidefault" AutoEventWireup="false" %>
<!DOCTYPE html>
<html id="eidefaulthtml1" runat="server">
<head id="eidefaulthead1" runat="server">
    <title id="eititle1" runat="server"></title>
    <link href="eistyle.css" rel="stylesheet" type="text/css" />
    <script type="text/javascript" src="eijscript.js"></script>
</head>
<body id="eidefaultbody1" runat="server">
    <form id="eidefaultform1" runat="server">
        <asp:ScriptManager ID="eibodyScriptManager1" runat="server" />
        <asp:UpdateProgress ID="eibuildupdateprogress1" runat="server">
            <ProgressTemplate>Please wait...</ProgressTemplate>
        </asp:UpdateProgress>
        <div id="eiheaderdiv1" runat="server" visible="false"></div>
        <div id="eisinglelevelmenudiv1" runat="server" visible="false"></div>
        <div id="eimultilevelmenudiv1" runat="server" visible="false">
            <asp:Menu ID="eimultilevelmenu1" runat="server" Orientation="Horizontal" RenderingMode="Table" />
        </div>
        <div id="eisidemenubuttondiv1" runat="server" visible="false"></div>
        <div id="eisidemenunobuttondiv1" runat="server" visible="false"></div>
        <div id="eiiframesf2wrap" runat="server" visible="false">
            <iframe id="eiiframesf2" name="eiiframesf2" runat="server" frameborder="0" src='<%# DataBinder.Eval(Session, "[eiiframesf2]") %>'></iframe>
        </div>
        <div id="eilowerdiv1" runat="server" visible="false">
            <iframe id="eilowersideframe1" name="eilowersideframe1" runat="server" frameborder="0" src='<%# DataBinder.Eval(Session, "[eilowersideframe1]") %>'></iframe>
            <iframe id="eilowerbodyframe1" name="eilowerbodyframe1" runat="server" frameborder="0" src='<%# DataBinder.Eval(Session, "[eilowerbodyframe1]") %>'></iframe>
        </div>
        <div id="eisidediv1" runat="server" visible="false">
            <div id="eisidetreeview1div1wrapper" runat="server">
                <table id="eisidetable1" runat="server">
                    <tr>
                        <td><a id="eitimedate2" runat="server"></a></td>
                    </tr>
                    <tr>
                        <td><div id="eisidelabeldiv1" runat="server"><asp:HyperLink ID="eisidelabel1" runat="server" /></div></td>
                    </tr>
                </table>
                <div id="eisidetreeview1div1" runat="server">
                    <asp:TreeView ID="eisidetreeview1" runat="server" />
                </div>
            </div>
            <div id="eibarlowerdiv1" runat="server"></div>
        </div>
    </form>
</body>
</html>
