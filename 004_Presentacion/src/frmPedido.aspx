<%@ Page Title="Pedido" Language="C#" MasterPageFile="~/Site.Master" AutoEventWireup="true" CodeBehind="frmPedido.aspx.cs" Inherits="Presentacion.frmPedido" %>
<asp:Content ID="BodyContent" runat="server" ContentPlaceHolderID="MainContent">
    <h2>Pedido</h2>
    <p>Número: <asp:TextBox ID="txtId" runat="server" ReadOnly="true" />
        Fecha: <asp:TextBox ID="txtFecha" runat="server" ReadOnly="true" /></p>
    <asp:UpdatePanel ID="UpdatePanel2" runat="server"><ContentTemplate>
        <p>Empleado: <asp:TextBox ID="txtEmpleado" runat="server" ReadOnly="true" />
            <asp:Button ID="btnEmpleado" runat="server" Text="..." /></p>
    </ContentTemplate></asp:UpdatePanel>
    <asp:UpdatePanel ID="UpdatePanel1" runat="server"><ContentTemplate>
        <p>Proveedor: <asp:TextBox ID="txtProveedorNomb" runat="server" ReadOnly="true" />
            <asp:Button ID="btnProveedor" runat="server" Text="..." />
            RUC: <asp:TextBox ID="txtProveedorRuc" runat="server" ReadOnly="true" />
            Dirección: <asp:TextBox ID="txtProveedorDirección" runat="server" ReadOnly="true" /></p>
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
                    <asp:TextBox ID="gvCantPed" runat="server" Text='<%# Eval("Cantidad") %>' /></ItemTemplate></asp:TemplateField>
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
            Buscar proveedor: <asp:TextBox ID="txtProveedorBusca" runat="server" />
            <asp:Button ID="btnProvedorBusca" runat="server" Text="Buscar" />
            <asp:GridView ID="gvProveedor" runat="server" DataSourceID="ObjectDataSource3" DataKeyNames="Id" AutoGenerateSelectButton="true"
                OnSelectedIndexChanged="gvProveedor_SelectedIndexChanged" />
            <asp:ObjectDataSource ID="ObjectDataSource3" runat="server" TypeName="BL.ProveedorBL" SelectMethod="BuscarProveedorPorNombre">
                <SelectParameters><asp:ControlParameter Name="nombre" ControlID="txtProveedorBusca" PropertyName="Text" Type="String" ConvertEmptyStringToNull="false" /></SelectParameters>
            </asp:ObjectDataSource>
        </ContentTemplate></asp:UpdatePanel>
        <asp:Button ID="btnProveedorCerrar" runat="server" Text="Cerrar" />
    </asp:Panel>
    <ajaxToolkit:ModalPopupExtender ID="Panel3_ModalPopupExtender" runat="server" TargetControlID="btnProveedor" PopupControlID="Panel3" CancelControlID="btnProveedorCerrar" />
</asp:Content>
