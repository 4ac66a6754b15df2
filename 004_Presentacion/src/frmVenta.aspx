<%@ Page Title="Venta" Language="C#" MasterPageFile="~/Site.Master" AutoEventWireup="true" CodeBehind="frmVentas.aspx.cs" Inherits="Presentacion.frmVenta" %>
<asp:Content ID="BodyContent" runat="server" ContentPlaceHolderID="MainContent">
    <h2>Venta</h2>
    <p>Número: <asp:TextBox ID="txtId" runat="server" ReadOnly="true" />
        Fecha: <asp:TextBox ID="txtFecha" runat="server" ReadOnly="true" /></p>
    <asp:UpdatePanel ID="UpdatePanel2" runat="server"><ContentTemplate>
        <p>Empleado: <asp:TextBox ID="txtEmpleado" runat="server" ReadOnly="true" />
            <asp:Button ID="btnEmpleado" runat="server" Text="..." OnClick="btnEmpleado_Click" /></p>
    </ContentTemplate></asp:UpdatePanel>
    <asp:UpdatePanel ID="UpdatePanel1" runat="server"><ContentTemplate>
        <p>Cliente: <asp:TextBox ID="txtClienteNomb" runat="server" ReadOnly="true" />
            <asp:Button ID="btnCliente" runat="server" Text="..." />
            DNI o RUC: <asp:TextBox ID="txtClienteRuc" runat="server" ReadOnly="true" />
            Dirección: <asp:TextBox ID="txtClienteDirección" runat="server" ReadOnly="true" /></p>
    </ContentTemplate></asp:UpdatePanel>
    <asp:UpdatePanel ID="UpdatePanel3" runat="server"><ContentTemplate>
        <p><asp:Label ID="lblMensaje" runat="server" /></p>
        <p>Producto: <asp:TextBox ID="txtProductoId" runat="server" />
            <asp:Button ID="btnBuscaProdId" runat="server" Text="Buscar código" OnClick="btnBuscaProdId_Click" />
            <asp:Button ID="btnBuscarProducto" runat="server" Text="..." />
            <asp:TextBox ID="txtProductoDesc" runat="server" ReadOnly="true" />
            Cantidad: <asp:TextBox ID="txtProductoCant" runat="server" />
            Precio: <asp:TextBox ID="txtProductoPrec" runat="server" ReadOnly="true" />
            <asp:Button ID="btnAgregar" runat="server" Text="Agregar" OnClick="btnAgregar_Click" /></p>
    </ContentTemplate></asp:UpdatePanel>
    <asp:UpdatePanel ID="UpdatePanel4" runat="server"><ContentTemplate>
        <asp:GridView ID="gvDetalle" runat="server" AutoGenerateColumns="false" DataKeyNames="IdProducto"
            OnRowCommand="gvDetalle_RowCommand" OnSelectedIndexChanged="gvDetalle_SelectedIndexChanged">
            <Columns>
                <asp:BoundField DataField="IdProducto" HeaderText="Código" />
                <asp:TemplateField HeaderText="Producto"><ItemTemplate><%# Eval("ProductoA.Descripcion") %></ItemTemplate></asp:TemplateField>
                <asp:BoundField DataField="Precio" HeaderText="Precio" />
                <asp:TemplateField HeaderText="Cantidad"><ItemTemplate>
                    <asp:TextBox ID="txtCantGv" runat="server" Text='<%# Eval("Cantidad") %>' /></ItemTemplate></asp:TemplateField>
                <asp:BoundField DataField="Monto" HeaderText="Monto" />
                <asp:ButtonField CommandName="Actualizar" Text="Actualizar" />
                <asp:ButtonField CommandName="Quitar" Text="Quitar" />
                <asp:CommandField ShowSelectButton="true" SelectText="Anular" />
            </Columns>
        </asp:GridView>
    </ContentTemplate></asp:UpdatePanel>
    <asp:UpdatePanel ID="UpdatePanel8" runat="server"><ContentTemplate>
        <p>Total: <asp:Label ID="lblTotal" runat="server" /></p>
    </ContentTemplate></asp:UpdatePanel>
    <p><asp:Button ID="btnGuardar" runat="server" Text="Guardar" OnClick="btnGuardar_Click" />
        <asp:Button ID="btnDesactivar" runat="server" Text="Desactivar" OnClick="btnDesactivar_Click" />
        <asp:Button ID="Button1" runat="server" Text="Nuevo" OnClick="Button1_Click" /></p>

    <asp:Panel ID="Panel1" runat="server">
        <asp:UpdatePanel ID="UpdatePanel5" runat="server"><ContentTemplate>
            Buscar producto: <asp:TextBox ID="txtProductoBusca" runat="server" />
            <asp:Button ID="btnProductoBusca" runat="server" Text="Buscar" />
            <asp:GridView ID="gvProducto" runat="server" DataSourceID="ObjectDataSource1" DataKeyNames="Id" AutoGenerateSelectButton="true"
                OnSelectedIndexChanged="gvProducto_SelectedIndexChanged" />
            <asp:ObjectDataSource ID="ObjectDataSource1" runat="server" TypeName="BL.ProductoBL" SelectMethod="BuscarProductoPorNombre">
                <SelectParameters><asp:ControlParameter Name="nombre" ControlID="txtProductoBusca" PropertyName="Text" Type="String" ConvertEmptyStringToNull="false" /></SelectParameters>
            </asp:ObjectDataSource>
        </ContentTemplate></asp:UpdatePanel>
        <asp:Button ID="btnProductoCerrar" runat="server" Text="Cerrar" />
    </asp:Panel>
    <ajaxToolkit:ModalPopupExtender ID="Panel1_ModalPopupExtender" runat="server" TargetControlID="btnBuscarProducto" PopupControlID="Panel1" CancelControlID="btnProductoCerrar" />

    <asp:Panel ID="Panel2" runat="server">
        <asp:UpdatePanel ID="UpdatePanel6" runat="server"><ContentTemplate>
            Buscar empleado: <asp:TextBox ID="txtEmpleadoBusca" runat="server" />
            <asp:Button ID="btnEmpleadoBusca" runat="server" Text="Buscar" />
            <asp:GridView ID="gvEmpleado" runat="server" DataSourceID="ObjectDataSource2" DataKeyNames="Id" AutoGenerateSelectButton="true"
                OnSelectedIndexChanged="gvEmpleado_SelectedIndexChanged" />
            <asp:ObjectDataSource ID="ObjectDataSource2" runat="server" TypeName="BL.EmpleadoBL" SelectMethod="BuscarEmpleadoPorNombre">
                <SelectParameters><asp:ControlParameter Name="nombre" ControlID="txtEmpleadoBusca" PropertyName="Text" Type="String" ConvertEmptyStringToNull="false" /></SelectParameters>
            </asp:ObjectDataSource>
        </ContentTemplate></asp:UpdatePanel>
        <asp:Button ID="btnEmpleadoCerrar" runat="server" Text="Cerrar" />
    </asp:Panel>
    <ajaxToolkit:ModalPopupExtender ID="Panel2_ModalPopupExtender" runat="server" TargetControlID="btnEmpleado" PopupControlID="Panel2" CancelControlID="btnEmpleadoCerrar" />

    <asp:Panel ID="Panel3" runat="server">
        <asp:UpdatePanel ID="UpdatePanel7" runat="server"><ContentTemplate>
            Buscar cliente: <asp:TextBox ID="txtClienteBusca" runat="server" />
            <asp:Button ID="btnClienteBusca" runat="server" Text="Buscar" />
            <asp:GridView ID="gvCliente" runat="server" DataSourceID="ObjectDataSource3" DataKeyNames="Id" AutoGenerateSelectButton="true"
                OnSelectedIndexChanged="gvCliente_SelectedIndexChanged" />
            <asp:ObjectDataSource ID="ObjectDataSource3" runat="server" TypeName="BL.ClienteBL" SelectMethod="BuscarClientePorNombre">
                <SelectParameters><asp:ControlParameter Name="nombre" ControlID="txtClienteBusca" PropertyName="Text" Type="String" ConvertEmptyStringToNull="false" /></SelectParameters>
            </asp:ObjectDataSource>
        </ContentTemplate></asp:UpdatePanel>
        <asp:Button ID="btnClienteCerrar" runat="server" Text="Cerrar" />
    </asp:Panel>
    <ajaxToolkit:ModalPopupExtender ID="Panel3_ModalPopupExtender" runat="server" TargetControlID="btnCliente" PopupControlID="Panel3" CancelControlID="btnClienteCerrar" />
</asp:Content>
