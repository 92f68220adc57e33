<%@ Control Language="C#" AutoEventWireup="false" Inherits="rentelin.melbedor.LiveProjectFolder.Web.Portal.wpMyJobs" %>
<asp:GridView ID="GridView1" runat="server" AutoGenerateColumns="False" AllowPaging="True" Width="100%" />
