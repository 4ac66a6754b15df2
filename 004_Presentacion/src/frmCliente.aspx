<%@ Page Title="Cliente" Language="C#" MasterPageFile="~/Site.Master" AutoEventWireup="true" CodeBehind="frmCliente.aspx.cs" Inherits="Presentacion.frmCliente" %>
<asp:Content ID="BodyContent" runat="server" ContentPlaceHolderID="MainContent">
    <h2>Cliente</h2>
    <asp:FormView ID="FormView1" runat="server" DataSourceID="ObjectDataSource1" DataKeyNames="Id" DefaultMode="Insert"
        OnItemInserted="FormView1_ItemInserted" OnItemUpdated="FormView1_ItemUpdated">
        <InsertItemTemplate>
            Nombre: <asp:TextBox ID="NombresCompTextBox" runat="server" Text='<%# Bind("NombresComp") %>' /><br />
            DNI o RUC: <asp:TextBox ID="DniRucTextBox" runat="server" Text='<%# Bind("DniRuc") %>' /><br />
            Dirección: <asp:TextBox ID="DireccionTextBox" runat="server" Text='<%# Bind("Direccion") %>' /><br />
            Correo: <asp:TextBox ID="EmailTextBox" runat="server" Text='<%# Bind("Email") %>' /><br />
            Teléfono: <asp:TextBox ID="TelefonoTextBox" runat="server" Text='<%# Bind("Telefono") %>' /><br />
            Tipo: <asp:TextBox ID="TipoClienteTextBox" runat="server" Text='<%# Bind("TipoCliente") %>' ReadOnly="true" /><br />
            <asp:Button ID="InsertButton" runat="server" CommandName="Insert" Text="Guardar" OnClick="InsertButton_Click" />
        </InsertItemTemplate>
        <EditItemTemplate>
            Código: <asp:Label ID="IdLabel" runat="server" Text='<%# Eval("Id") %>' /><br />
            Nombre: <asp:TextBox ID="NombresCompTextBox" runat="server" Text='<%# Bind("NombresComp") %>' /><br />
            DNI o RUC: <asp:TextBox ID="DniRucTextBox" runat="server" Text='<%# Bind("DniRuc") %>' /><br />
            Dirección: <asp:TextBox ID="DireccionTextBox" runat="server" Text='<%# Bind("Direccion") %>' /><br />
            Correo: <asp:TextBox ID="EmailTextBox" runat="server" Text='<%# Bind("Email") %>' /><br />
            Teléfono: <asp:TextBox ID="TelefonoTextBox" runat="server" Text='<%# Bind("Telefono") %>' /><br />
            Tipo: <asp:TextBox ID="TipoClienteTextBox" runat="server" Text='<%# Bind("TipoCliente") %>' ReadOnly="true" /><br />
            <asp:Button ID="UpdateButton" runat="server" CommandName="Update" Text="Guardar" OnClick="UpdateButton_Click" />
        </EditItemTemplate>
        <ItemTemplate>
            ¿Eliminar <%# HttpUtility.HtmlEncode(Eval("NombresComp")) %>? <asp:Button ID="DeleteButton" runat="server" Text="Eliminar" />
        </ItemTemplate>
    </asp:FormView>
    <asp:ObjectDataSource ID="ObjectDataSource1" runat="server" TypeName="BL.ClienteBL" DataObjectTypeName="DOMINIO.Cliente"
        SelectMethod="BuscarClientePorCodigo" InsertMethod="Guardar" UpdateMethod="Guardar" DeleteMethod="DeleteCliente">
        <SelectParameters><asp:QueryStringParameter Name="codigo" QueryStringField="codigo" Type="Int32" /></SelectParameters>
        <DeleteParameters><asp:QueryStringParameter Name="codigo" QueryStringField="codigo" Type="Int32" /></DeleteParameters>
    </asp:ObjectDataSource>
</asp:Content>
