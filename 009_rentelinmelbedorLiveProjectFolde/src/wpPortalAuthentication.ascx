<%@ Control Language="C#" AutoEventWireup="false" Inherits="rentelin.melbedor.LiveProjectFolder.Web.Portal.wpPortalAuthentication" %>
<asp:Login ID="ctlLogin" runat="server" />
