<%@ Page Title="Roles" Language="C#" MasterPageFile="~/Site.Master" AutoEventWireup="true" CodeBehind="frmRoles.aspx.cs" Inherits="Presentacion.AdminRoles" %>
<asp:Content ID="BodyContent" runat="server" ContentPlaceHolderID="MainContent">
    <h2>Roles de <asp:Label ID="lblUsuario" runat="server" /></h2>
    <table>
        <tr><th>Roles</th><th></th><th>Roles del usuario</th></tr>
        <tr>
            <td><asp:ListBox ID="lbRoles" runat="server" /></td>
            <td><asp:Button ID="btnAgregar" runat="server" Text="Agregar &gt;" OnClick="btnAgregar_Click" /><br />
                <asp:Button ID="btnQuitar" runat="server" Text="&lt; Quitar" OnClick="btnQuitar_Click" /></td>
            <td><asp:ListBox ID="lbRolesForUser" runat="server" /></td>
        </tr>
    </table>
    <p>Nuevo rol: <asp:TextBox ID="txtNewRol" runat="server" />
        <asp:Button ID="btnCrearRol" runat="server" Text="Crear rol" OnClick="btnCrearRol_Click" />
        <asp:Label ID="lblMsgError" runat="server" /></p>
</asp:Content>
