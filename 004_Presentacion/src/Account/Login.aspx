<%@ Page Title="Iniciar sesión" Language="C#" MasterPageFile="~/Site.Master" AutoEventWireup="true" CodeBehind="Login.aspx.cs" Inherits="Presentacion.Account.Login" %>
<asp:Content ID="BodyContent" runat="server" ContentPlaceHolderID="MainContent">
    <h2>Iniciar sesión</h2>
    <asp:Login ID="LoginUser" runat="server" EnableViewState="false" />
    <p><asp:HyperLink ID="RegisterHyperLink" runat="server">Registrarse</asp:HyperLink></p>
</asp:Content>
