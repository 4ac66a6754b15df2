<%@ Page Title="Proveedor" Language="C#" MasterPageFile="~/Site.Master" AutoEventWireup="true" CodeBehind="frmProveedor.aspx.cs" Inherits="Presentacion.frmProveedor" %>
<asp:Content ID="BodyContent" runat="server" ContentPlaceHolderID="MainContent">
    <h2>Proveedor</h2>
    <asp:FormView ID="FormView1" runat="server" DataSourceID="ObjectDataSource1" DataKeyNames="Id" DefaultMode="Insert"
        OnItemInserted="FormView1_ItemInserted" OnItemUpdated="FormView1_ItemUpdated">
        <InsertItemTemplate>
            RUC: <asp:TextBox ID="RucTextBox" runat="server" Text='<%# Bind("Ruc") %>' /><br />
            Razón social: <asp:TextBox ID="RazonSocialTextBox" runat="server" Text='<%# Bind("RazonSocial") %>' /><br />
            Dirección: <asp:TextBox ID="DireccionTextBox" runat="server" Text='<%# Bind("Direccion") %>' /><br />
            <asp:Button ID="InsertButton" runat="server" CommandName="Insert" Text="Guardar" />
        </InsertItemTemplate>
        <EditItemTemplate>
            Código: <asp:Label ID="IdLabel" runat="server" Text='<%# Eval("Id") %>' /><br />
            RUC: <asp:TextBox ID="RucTextBox" runat="server" Text='<%# Bind("Ruc") %>' /><br />
            Razón social: <asp:TextBox ID="RazonSocialTextBox" runat="server" Text='<%# Bind("RazonSocial") %>' /><br />
            Dirección: <asp:TextBox ID="DireccionTextBox" runat="server" Text='<%# Bind("Direccion") %>' /><br />
            <asp:Button ID="UpdateButton" runat="server" CommandName="Update" Text="Guardar" />
        </EditItemTemplate>
        <ItemTemplate>
            ¿Eliminar <%# HttpUtility.HtmlEncode(Eval("RazonSocial")) %>? <asp:Button ID="DeleteButton" runat="server" Text="Eliminar" />
        </ItemTemplate>
    </asp:FormView>
    <asp:ObjectDataSource ID="ObjectDataSource1" runat="server" TypeName="BL.ProveedorBL" DataObjectTypeName="DOMINIO.Proveedor"
        SelectMethod="BuscarProveedorPorCodigo" InsertMethod="Guardar" UpdateMethod="Guardar" DeleteMethod="DeleteProveedor">
        <SelectParameters><asp:QueryStringParameter Name="codigo" QueryStringField="codigo" Type="Int32" /></SelectParameters>
        <DeleteParameters><asp:QueryStringParameter Name="codigo" QueryStringField="codigo" Type="Int32" /></DeleteParameters>
    </asp:ObjectDataSource>
</asp:Content>
