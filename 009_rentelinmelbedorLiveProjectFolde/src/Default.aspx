<%@ Page Language="C#" MasterPageFile="~/Master.master" AutoEventWireup="false" Inherits="rentelin.melbedor.LiveProjectFolder.Web.Portal._Default" Title="LiveProjectFolder" %>
<%@ Register Src="~/wpPortalAuthentication.ascx" TagName="wpPortalAuthentication" TagPrefix="uc1" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder" runat="server">
    <asp:WebPartZone ID="WebPartZone1" runat="server">
        <ZoneTemplate><uc1:wpPortalAuthentication ID="wpPortalAuthentication1" runat="server" /></ZoneTemplate>
    </asp:WebPartZone>
</asp:Content>
