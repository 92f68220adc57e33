<%@ Page Language="C#" MasterPageFile="~/Master.master" AutoEventWireup="false" Inherits="rentelin.melbedor.LiveProjectFolder.Web.Portal.MyOverview" Title="LiveProjectFolder" %>
<%@ Register Src="~/wpMyProjects.ascx" TagName="wpMyProjects" TagPrefix="uc1" %>
<%@ Register Src="~/wpMyJobs.ascx" TagName="wpMyJobs" TagPrefix="uc1" %>
<%@ Register Src="~/wpMyRunningProjects.ascx" TagName="wpMyRunningProjects" TagPrefix="uc1" %>
<%@ Register Src="~/wpMyRunningJobs.ascx" TagName="wpMyRunningJobs" TagPrefix="uc1" %>
<%@ Register Src="~/wpMyTasks.ascx" TagName="wpMyTasks" TagPrefix="uc1" %>
<%@ Register Src="~/MyResourceAssignments.ascx" TagName="MyResourceAssignments" TagPrefix="uc1" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder" runat="server">
    <asp:CatalogZone ID="CatalogZone1" runat="server" HeaderText="Geschlossene Web Parts">
        <ZoneTemplate><asp:PageCatalogPart ID="PageCatalogPart1" runat="server" /></ZoneTemplate>
    </asp:CatalogZone>
    <table width="100%"><tr>
    <td valign="top" width="50%">
    <asp:WebPartZone ID="WebPartZone1" runat="server">
        <ZoneTemplate>
            <uc1:wpMyProjects ID="wpMyProjects1" runat="server" />
            <uc1:wpMyJobs ID="wpMyJobs1" runat="server" />
        </ZoneTemplate>
    </asp:WebPartZone>
    <asp:WebPartZone ID="WebPartZone5" runat="server">
        <ZoneTemplate><uc1:wpMyTasks ID="wpMyTasks1" runat="server" /></ZoneTemplate>
    </asp:WebPartZone>
    </td><td valign="top" width="50%">
    <asp:WebPartZone ID="WebPartZone2" runat="server">
        <ZoneTemplate>
            <uc1:wpMyRunningProjects ID="wpMyRunningProjects1" runat="server" />
            <uc1:wpMyRunningJobs ID="wpMyRunningJobs1" runat="server" />
        </ZoneTemplate>
    </asp:WebPartZone>
    <asp:WebPartZone ID="WebPartZone6" runat="server">
        <ZoneTemplate><uc1:MyResourceAssignments ID="wpMyResourceAssignments1" runat="server" /></ZoneTemplate>
    </asp:WebPartZone>
    </td></tr></table>
</asp:Content>
