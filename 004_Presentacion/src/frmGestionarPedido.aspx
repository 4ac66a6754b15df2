<%@ Page Title="Pedidos" Language="C#" MasterPageFile="~/Site.Master" AutoEventWireup="true" CodeBehind="frmGestionarPedido.aspx.cs" Inherits="Presentacion.frmGestionarPedido" %>
<asp:Content ID="BodyContent" runat="server" ContentPlaceHolderID="MainContent">
    <h2>Pedidos</h2>
    <asp:Label ID="Label1" runat="server" Text="Buscar por proveedor:" />
    <asp:TextBox ID="txtBusca" runat="server" />
    <asp:Button ID="btnBuscar" runat="server" Text="Buscar" />
    <asp:Button ID="btnNuevo" runat="server" Text="Nuevo" OnClick="btnNuevo_Click" />
    <asp:GridView ID="GridView1" runat="server" DataSourceID="ObjectDataSource1">
        <Columns>
            <asp:HyperLinkField Text="Editar" DataNavigateUrlFields="Id" DataNavigateUrlFormatString="frmPedido.aspx?acc=editar&IdPed={0}" />
            <asp:TemplateField HeaderText="Proveedor"><ItemTemplate><%# Eval("ProveedorA.RazonSocial") %></ItemTemplate></asp:TemplateField>
        </Columns>
    </asp:GridView>
    <asp:ObjectDataSource ID="ObjectDataSource1" runat="server" TypeName="BL.PedidoBL" SelectMethod="BuscarPorProveedor">
        <SelectParameters>
            <asp:ControlParameter Name="nombre" ControlID="txtBusca" PropertyName="Text" Type="String" ConvertEmptyStringToNull="false" />
        </SelectParameters>
    </asp:ObjectDataSource>
</asp:Content>
