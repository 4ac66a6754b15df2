<%@ Page Title="Usuarios" Language="C#" MasterPageFile="~/Site.Master" AutoEventWireup="true" CodeBehind="ListarUsuarios.aspx.cs" Inherits="Presentacion.ListarUsuarios" %>
<asp:Content ID="BodyContent" runat="server" ContentPlaceHolderID="MainContent">
    <h2>Usuarios</h2>
    <asp:GridView ID="gvUsuarios" runat="server" AutoGenerateColumns="false">
        <Columns>
            <asp:HyperLinkField HeaderText="Usuario" DataTextField="UserName" DataNavigateUrlFields="UserName" DataNavigateUrlFormatString="AdminRoles.aspx?user={0}" />
            <asp:BoundField HeaderText="Correo" DataField="Email" />
        </Columns>
    </asp:GridView>
</asp:Content>
