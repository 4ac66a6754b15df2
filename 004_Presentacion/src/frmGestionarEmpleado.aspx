<%@ Page Title="Empleados" Language="C#" MasterPageFile="~/Site.Master" AutoEventWireup="true" CodeBehind="frmGestionarEmpleado.aspx.cs" Inherits="Presentacion.frmGestionarEmpleado" %>
<asp:Content ID="BodyContent" runat="server" ContentPlaceHolderID="MainContent">
    <h2>Empleados</h2>
    <asp:Label ID="Label1" runat="server" Text="Buscar por nombre:" />
    <asp:TextBox ID="txtBusca" runat="server" />
    <asp:Button ID="btnBuscar" runat="server" Text="Buscar" OnClick="btnBuscar_Click" />
    <asp:Button ID="btnNuevo" runat="server" Text="Nuevo" OnClick="btnNuevo_Click" />
    <asp:GridView ID="GridView1" runat="server" DataSourceID="ObjectDataSource1">
        <Columns>
            <asp:HyperLinkField Text="Editar" DataNavigateUrlFields="Id" DataNavigateUrlFormatString="frmEmpleado.aspx?acc=editar&codigo={0}" />
        </Columns>
    </asp:GridView>
    <asp:ObjectDataSource ID="ObjectDataSource1" runat="server" TypeName="BL.EmpleadoBL" SelectMethod="BuscarEmpleadoPorNombre">
        <SelectParameters>
            <asp:ControlParameter Name="nombre" ControlID="txtBusca" PropertyName="Text" Type="String" ConvertEmptyStringToNull="false" />
        </SelectParameters>
    </asp:ObjectDataSource>
</asp:Content>
