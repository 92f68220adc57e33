<%@ Page Language="C#" MasterPageFile="~/Master.master" AutoEventWireup="false" Inherits="rentelin.melbedor.LiveProjectFolder.Web.Portal.Project" Title="LiveProjectFolder" %>
<%@ Register Src="~/wpJobs.ascx" TagName="wpJobs" TagPrefix="uc1" %>
<%@ Register Src="~/wpResources.ascx" TagName="wpResources" TagPrefix="uc1" %>
<%@ Register Src="~/wpProjectInfos.ascx" TagName="wpProjectInfos" TagPrefix="uc1" %>
<%@ Register Src="~/wpTasks.ascx" TagName="wpTasks" TagPrefix="uc1" %>
<%@ Register Src="~/wpItems.ascx" TagName="wpItems" TagPrefix="uc1" %>
<%@ Register Src="~/wpSchedule.ascx" TagName="wpSchedule" TagPrefix="uc1" %>
<%@ Register Src="~/wpAttachments.ascx" TagName="wpAttachments" TagPrefix="uc1" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder" runat="server">
    <asp:CatalogZone ID="CatalogZone1" runat="server" HeaderText="Geschlossene Web Parts">
        <ZoneTemplate><asp:PageCatalogPart ID="PageCatalogPart1" runat="server" /></ZoneTemplate>
    </asp:CatalogZone>
    <asp:WebPartZone ID="WebPartZone1" runat="server">
        <ZoneTemplate>
            <uc1:wpJobs ID="wpJobs1" runat="server" />
            <uc1:wpResources ID="wpResources1" runat="server" />
        </ZoneTemplate>
    </asp:WebPartZone>
    <table width="100%"><tr>
    <td valign="top" width="50%">
    <asp:WebPartZone ID="WebPartZone2" runat="server">
        <ZoneTemplate><uc1:wpProjectInfos ID="wpProjectInfos1" runat="server" /></ZoneTemplate>
    </asp:WebPartZone>
    <asp:WebPartZone ID="WebPartZone4" runat="server">
        <ZoneTemplate><uc1:wpSchedule ID="wpSchedule1" runat="server" /></ZoneTemplate>
    </asp:WebPartZone>
    </td><td valign="top" width="50%">
    <asp:WebPartZone ID="WebPartZone3" runat="server">
        <ZoneTemplate>
            <uc1:wpTasks ID="wpTasks1" runat="server" />
            <uc1:wpItems ID="wpItems2" runat="server" />
        </ZoneTemplate>
    </asp:WebPartZone>
    <asp:WebPartZone ID="WebPartZone5" runat="server">
        <ZoneTemplate><uc1:wpAttachments ID="wpAttachments1" runat="server" /></ZoneTemplate>
    </asp:WebPartZone>
    </td></tr></table>
</asp:Content>
