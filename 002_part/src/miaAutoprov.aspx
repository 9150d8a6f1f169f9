<%@ Page AutoEventWireup="false" Inherits="_dev_miaAutoprov" %>
<!DOCTYPE html>
<html>
<head runat="server">
    <title>miaAutoprov</title>
</head>
<body>
    <form id="form1" runat="server">
        <asp:HiddenField ID="hid_xml" runat="server" />
        <div>UniqueIDOfAccount <asp:TextBox ID="tbox_UniqueIDOfAccount" runat="server" /></div>
        <div>Registrar <asp:TextBox ID="tbox_Registrar" runat="server" /></div>
        <div>Realm <asp:TextBox ID="tbox_Realm" runat="server" /></div>
        <div>UserName <asp:TextBox ID="tbox_UserName" runat="server" /></div>
        <div>Password <asp:TextBox ID="tbox_Password" runat="server" /></div>
        <div>AuthUSer <asp:TextBox ID="tbox_AuthUSer" runat="server" /></div>
        <div>INTEGERUsername <asp:TextBox ID="tbox_INTEGERUsername" runat="server" /></div>
        <div>INTEGERPassword <asp:TextBox ID="tbox_INTEGERPassword" runat="server" /></div>
        <div>INTEGERArchivURL <asp:TextBox ID="tbox_INTEGERArchivURL" runat="server" /></div>
        <div>DisableVideo <asp:TextBox ID="tbox_DisableVideo" runat="server" /></div>
        <div>SocketType <asp:TextBox ID="tbox_SocketType" runat="server" /></div>
        <div>SIPPort <asp:TextBox ID="tbox_SIPPort" runat="server" /></div>
        <div>RegisterExpires <asp:TextBox ID="tbox_RegisterExpires" runat="server" /></div>
        <div>DNSServer <asp:TextBox ID="tbox_DNSServer" runat="server" /></div>
        <div>Anonymous <asp:TextBox ID="tbox_Anonymous" runat="server" /></div>
        <div>DTMFInbandOutband <asp:TextBox ID="tbox_DTMFInbandOutband" runat="server" /></div>
        <div>UseExternalIP <asp:TextBox ID="tbox_UseExternalIP" runat="server" /></div>
        <asp:Button ID="btn_do" runat="server" Text="Send" />
        <div id="div_logs" runat="server"></div>
    </form>
</body>
</html>
