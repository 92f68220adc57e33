<%@ Control Language="C#" AutoEventWireup="false" Inherits="rentelin.melbedor.LiveProjectFolder.Web.Portal.wpProjectInfos" %>
<asp:Panel ID="pnlContent" runat="server">
    <asp:Table ID="tblProjectInfo" runat="server" />
    <asp:Panel ID="pnlRTF" runat="server" />
</asp:Panel>
