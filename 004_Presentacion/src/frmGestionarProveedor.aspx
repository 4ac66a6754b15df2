<%@ Page Title="Proveedores" Language="C#" MasterPageFile="~/Site.Master" AutoEventWireup="true" CodeBehind="frmGestionarProveedor.aspx.cs" Inherits="Presentacion.frmGestionarProveedor" %>
<asp:Content ID="BodyContent" runat="server" ContentPlaceHolderID="MainContent">
    <h2>Proveedores</h2>
    <asp:Label ID="Label1" runat="server" Text="Buscar por nombre:" />
    <asp:TextBox ID="txtBusca" runat="server" />
    <asp:Button ID="btnBuscar" runat="server" Text="Buscar" />
    <asp:Button ID="btnNuevoProveedor" runat="server" Text="Nuevo" OnClick="btnNuevoProveedor_Click" />
    <asp:GridView ID="GridView1" runat="server" DataSourceID="ObjectDataSource1">
        <Columns>
            <asp:HyperLinkField Text="Editar" DataNavigateUrlFields="Id" DataNavigateUrlFormatString="frmProveedor.aspx?acc=editar&codigo={0}" />
            <asp:HyperLinkField Text="Eliminar" DataNavigateUrlFields="Id" DataNavigateUrlFormatString="frmProveedor.aspx?acc=eliminar&codigo={0}" />
        </Columns>
    </asp:GridView>
    <asp:ObjectDataSource ID="ObjectDataSource1" runat="server" TypeName="BL.ProveedorBL" SelectMethod="BuscarProveedorPorNombre">
        <SelectParameters>
            <asp:ControlParameter Name="nombre" ControlID="txtBusca" PropertyName="Text" Type="String" ConvertEmptyStringToNull="false" />
        </SelectParameters>
    </asp:ObjectDataSource>
</asp:Content>
