<%@ Page Title="Empleado" Language="C#" MasterPageFile="~/Site.Master" AutoEventWireup="true" CodeBehind="frmEmpleado.aspx.cs" Inherits="Presentacion.frmEmpleado" %>
<asp:Content ID="BodyContent" runat="server" ContentPlaceHolderID="MainContent">
    <h2>Empleado</h2>
    <asp:FormView ID="FormView1" runat="server" DataSourceID="ObjectDataSource1" DataKeyNames="Id" DefaultMode="Insert"
        OnItemInserted="FormView1_ItemInserted" OnItemUpdated="FormView1_ItemUpdated">
        <InsertItemTemplate>
            Nombre: <asp:TextBox ID="NombreCompletoTextBox" runat="server" Text='<%# Bind("NombreCompleto") %>' /><br />
            DNI: <asp:TextBox ID="DniTextBox" runat="server" Text='<%# Bind("Dni") %>' /><br />
            <asp:Button ID="InsertButton" runat="server" CommandName="Insert" Text="Guardar" />
        </InsertItemTemplate>
        <EditItemTemplate>
            Código: <asp:Label ID="IdLabel" runat="server" Text='<%# Eval("Id") %>' /><br />
            Nombre: <asp:TextBox ID="NombreCompletoTextBox" runat="server" Text='<%# Bind("NombreCompleto") %>' /><br />
            DNI: <asp:TextBox ID="DniTextBox" runat="server" Text='<%# Bind("Dni") %>' /><br />
            <asp:Button ID="UpdateButton" runat="server" CommandName="Update" Text="Guardar" />
        </EditItemTemplate>
    </asp:FormView>
    <asp:ObjectDataSource ID="ObjectDataSource1" runat="server" TypeName="BL.EmpleadoBL" DataObjectTypeName="DOMINIO.Empleado"
        SelectMethod="BuscarEmpleadoPorCodigo" InsertMethod="Guardar" UpdateMethod="Guardar">
        <SelectParameters><asp:QueryStringParameter Name="codigo" QueryStringField="codigo" Type="Int32" /></SelectParameters>
    </asp:ObjectDataSource>
</asp:Content>
