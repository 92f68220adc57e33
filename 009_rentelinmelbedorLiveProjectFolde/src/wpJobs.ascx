<%@ Control Language="C#" AutoEventWireup="false" Inherits="rentelin.melbedor.LiveProjectFolder.Web.Portal.wpJobs" %>
<asp:Panel ID="pnlContent" runat="server"><asp:Panel ID="pnlJobs" runat="server" /></asp:Panel>
