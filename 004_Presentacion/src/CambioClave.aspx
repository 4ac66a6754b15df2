<%@ Page Title="Cambio de clave" Language="C#" MasterPageFile="~/Site.Master" AutoEventWireup="true" CodeBehind="CambioClave.aspx.cs" Inherits="Presentacion.CambioClave" %>
<asp:Content ID="BodyContent" runat="server" ContentPlaceHolderID="MainContent">
    <h2>Cambio de clave</h2>
    <asp:ChangePassword ID="ChangePassword1" runat="server" />
</asp:Content>
