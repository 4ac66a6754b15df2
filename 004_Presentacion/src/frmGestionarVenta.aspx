<%@ Page Title="Ventas" Language="C#" MasterPageFile="~/Site.Master" AutoEventWireup="true" CodeBehind="frmGestionarVenta.aspx.cs" Inherits="Presentacion.frmGestionarVenta" %>
<asp:Content ID="BodyContent" runat="server" ContentPlaceHolderID="MainContent">
    <h2>Ventas</h2>
    <asp:Label ID="Label1" runat="server" Text="Buscar por cliente:" />
    <asp:TextBox ID="txtBusca" runat="server" />
    <asp:Button ID="btnBuscar" runat="server" Text="Buscar" />
    <asp:Button ID="btnNuevaVenta" runat="server" Text="Nuevo" OnClick="btnNuevaVenta_Click" />
    <asp:GridView ID="GridView1" runat="server" DataSourceID="ObjectDataSource1">
        <Columns>
            <asp:HyperLinkField Text="Editar" DataNavigateUrlFields="Id" DataNavigateUrlFormatString="frmVenta.aspx?acc=editar&IdVent={0}" />
            <asp:TemplateField HeaderText="Cliente"><ItemTemplate><%# Eval("ClienteA.NombresComp") %></ItemTemplate></asp:TemplateField>
        </Columns>
    </asp:GridView>
    <asp:ObjectDataSource ID="ObjectDataSource1" runat="server" TypeName="BL.VentaBL" SelectMethod="BuscarPorCliente">
        <SelectParameters>
            <asp:ControlParameter Name="nombre" ControlID="txtBusca" PropertyName="Text" Type="String" ConvertEmptyStringToNull="false" />
        </SelectParameters>
    </asp:ObjectDataSource>
</asp:Content>
