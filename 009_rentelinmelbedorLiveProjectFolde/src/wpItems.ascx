<%@ Control Language="C#" AutoEventWireup="false" Inherits="rentelin.melbedor.LiveProjectFolder.Web.Portal.wpItems" %>
<asp:GridView ID="GridView1" runat="server" AutoGenerateColumns="False" AllowPaging="True" Width="100%" />
