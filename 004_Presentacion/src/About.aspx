<%@ Page Title="Acerca de" Language="C#" MasterPageFile="~/Site.Master" AutoEventWireup="true" CodeBehind="About.aspx.cs" Inherits="Presentacion.About" %>
<asp:Content ID="BodyContent" runat="server" ContentPlaceHolderID="MainContent">
    <h2>Acerca de</h2>
    <p>Kardex lleva los clientes, empleados, proveedores, productos, pedidos y ventas de la empresa.</p>
</asp:Content>
