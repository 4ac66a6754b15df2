<%@ Page Title="Producto" Language="C#" MasterPageFile="~/Site.Master" AutoEventWireup="true" CodeBehind="frmProducto.aspx.cs" Inherits="Presentacion.frmProducto" %>
<asp:Content ID="BodyContent" runat="server" ContentPlaceHolderID="MainContent">
    <h2>Producto</h2>
    <asp:FormView ID="FormView1" runat="server" DataSourceID="ObjectDataSource1" DataKeyNames="Id" DefaultMode="Insert"
        OnItemInserted="FormView1_ItemInserted" OnItemUpdated="FormView1_ItemUpdated">
        <InsertItemTemplate>
            Descripción: <asp:TextBox ID="DescripcionTextBox" runat="server" Text='<%# Bind("Descripcion") %>' />
                <asp:RequiredFieldValidator runat="server" ControlToValidate="DescripcionTextBox" ErrorMessage="Ingrese la descripción" Text="*" /><br />
            Precio: <asp:TextBox ID="PrecioTextBox" runat="server" Text='<%# Bind("Precio") %>' />
                <asp:CompareValidator runat="server" ControlToValidate="PrecioTextBox" Operator="DataTypeCheck" Type="Double" ErrorMessage="El precio debe ser un número" Text="*" />
                <asp:RequiredFieldValidator runat="server" ControlToValidate="PrecioTextBox" ErrorMessage="Ingrese el precio" Text="*" /><br />
            <asp:Button ID="InsertButton" runat="server" CommandName="Insert" Text="Guardar" />
        </InsertItemTemplate>
        <EditItemTemplate>
            Código: <asp:Label ID="IdLabel" runat="server" Text='<%# Eval("Id") %>' /><br />
            Descripción: <asp:TextBox ID="DescripcionTextBox" runat="server" Text='<%# Bind("Descripcion") %>' />
                <asp:RequiredFieldValidator runat="server" ControlToValidate="DescripcionTextBox" ErrorMessage="Ingrese la descripción" Text="*" /><br />
            Precio: <asp:TextBox ID="PrecioTextBox" runat="server" Text='<%# Bind("Precio") %>' />
                <asp:CompareValidator runat="server" ControlToValidate="PrecioTextBox" Operator="DataTypeCheck" Type="Double" ErrorMessage="El precio debe ser un número" Text="*" />
                <asp:RequiredFieldValidator runat="server" ControlToValidate="PrecioTextBox" ErrorMessage="Ingrese el precio" Text="*" /><br />
            <asp:Button ID="UpdateButton" runat="server" CommandName="Update" Text="Guardar" />
        </EditItemTemplate>
        <ItemTemplate>
            ¿Eliminar <%# HttpUtility.HtmlEncode(Eval("Descripcion")) %>? <asp:Button ID="DeleteButton" runat="server" Text="Eliminar" />
        </ItemTemplate>
    </asp:FormView>
    <asp:ValidationSummary ID="vsErrores" runat="server" />
    <asp:ObjectDataSource ID="ObjectDataSource1" runat="server" TypeName="BL.ProductoBL" DataObjectTypeName="DOMINIO.Producto"
        SelectMethod="BuscarProductoPorCodigo" InsertMethod="Guardar" UpdateMethod="Guardar" DeleteMethod="DeleteProducto">
        <SelectParameters><asp:QueryStringParameter Name="codigo" QueryStringField="codigo" Type="Int32" /></SelectParameters>
        <DeleteParameters><asp:QueryStringParameter Name="codigo" QueryStringField="codigo" Type="Int32" /></DeleteParameters>
    </asp:ObjectDataSource>
</asp:Content>
