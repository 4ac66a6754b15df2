<%@ Page Title="Mapa del sitio" Language="C#" MasterPageFile="~/Site.Master" AutoEventWireup="true" CodeBehind="frmMapaWeb.aspx.cs" Inherits="Presentacion.frmMapaWeb" %>
<asp:Content ID="BodyContent" runat="server" ContentPlaceHolderID="MainContent">
    <h2>Mapa del sitio</h2>
    <asp:TreeView ID="WebSiteMapTreeView" runat="server" DataSourceID="SiteMapDataSource1" />
    <asp:SiteMapDataSource ID="SiteMapDataSource1" runat="server" />
</asp:Content>
