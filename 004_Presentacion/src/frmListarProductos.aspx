<%@ Page Title="Catálogo de productos" Language="C#" MasterPageFile="~/Site.Master" AutoEventWireup="true" CodeBehind="frmListarProductos.aspx.cs" Inherits="Presentacion.frmListarProductos" %>
<asp:Content ID="BodyContent" runat="server" ContentPlaceHolderID="MainContent">
    <h2>Catálogo de productos</h2>
    <asp:Label ID="Label1" runat="server" Text="Buscar por nombre:" />
    <asp:TextBox ID="txtBusca" runat="server" />
    <asp:Button ID="btnBuscar" runat="server" Text="Buscar" />
    <asp:GridView ID="GridView1" runat="server" DataSourceID="ObjectDataSource1" EnableViewState="false">
    </asp:GridView>
    <asp:ObjectDataSource ID="ObjectDataSource1" runat="server" TypeName="BL.ProductoBL" SelectMethod="BuscarProductoPorNombre">
        <SelectParameters>
            <asp:ControlParameter Name="nombre" ControlID="txtBusca" PropertyName="Text" Type="String" ConvertEmptyStringToNull="false" />
        </SelectParameters>
    </asp:ObjectDataSource>
</asp:Content>
