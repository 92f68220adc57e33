<%@ Application Language="C#" Inherits="rentelin.melbedor.LiveProjectFolder.Web.Portal.Global_asax" %>
