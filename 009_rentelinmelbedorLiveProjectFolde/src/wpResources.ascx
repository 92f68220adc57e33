<%@ Control Language="C#" AutoEventWireup="false" Inherits="rentelin.melbedor.LiveProjectFolder.Web.Portal.wpResources" %>
<asp:Panel ID="pnlContent" runat="server"><asp:Panel ID="pnlRessources" runat="server" /></asp:Panel>
