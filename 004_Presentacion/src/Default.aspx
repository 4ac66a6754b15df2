<%@ Page Title="Inicio" Language="C#" MasterPageFile="~/Site.Master" AutoEventWireup="true" CodeBehind="Default.aspx.cs" Inherits="Presentacion.Default" %>
<asp:Content ID="BodyContent" runat="server" ContentPlaceHolderID="MainContent">
    <h2>Bienvenido a Kardex</h2>
    <p>Clientes, empleados, proveedores, productos, pedidos y ventas.</p>
</asp:Content>
