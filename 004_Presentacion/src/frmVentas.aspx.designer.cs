namespace Presentacion
{
    public partial class frmVenta
    {
        protected global::System.Web.UI.WebControls.TextBox txtId;
        protected global::System.Web.UI.WebControls.TextBox txtFecha;
        protected global::System.Web.UI.UpdatePanel UpdatePanel2;
        protected global::System.Web.UI.WebControls.TextBox txtEmpleado;
        protected global::System.Web.UI.WebControls.Button btnEmpleado;
        protected global::System.Web.UI.WebControls.Button btnCliente;
        protected global::System.Web.UI.UpdatePanel UpdatePanel1;
        protected global::System.Web.UI.WebControls.TextBox txtClienteNomb;
        protected global::System.Web.UI.WebControls.TextBox txtClienteRuc;
        protected global::System.Web.UI.WebControls.TextBox txtClienteDirección;
        protected global::System.Web.UI.UpdatePanel UpdatePanel8;
        protected global::System.Web.UI.WebControls.Label lblTotal;
        protected global::System.Web.UI.WebControls.Button btnGuardar;
        protected global::System.Web.UI.WebControls.Button btnDesactivar;
        protected global::System.Web.UI.UpdatePanel UpdatePanel3;
        protected global::System.Web.UI.WebControls.Label lblMensaje;
        protected global::System.Web.UI.WebControls.TextBox txtProductoId;
        protected global::System.Web.UI.WebControls.Button btnBuscaProdId;
        protected global::System.Web.UI.WebControls.TextBox txtProductoDesc;
        protected global::System.Web.UI.WebControls.TextBox txtProductoCant;
        protected global::System.Web.UI.WebControls.TextBox txtProductoPrec;
        protected global::System.Web.UI.WebControls.Button btnAgregar;
        protected global::System.Web.UI.WebControls.Button btnBuscarProducto;
        protected global::System.Web.UI.UpdatePanel UpdatePanel4;
        protected global::System.Web.UI.WebControls.GridView gvDetalle;
        protected global::System.Web.UI.WebControls.Panel Panel1;
        protected global::System.Web.UI.UpdatePanel UpdatePanel5;
        protected global::System.Web.UI.WebControls.TextBox txtProductoBusca;
        protected global::System.Web.UI.WebControls.Button btnProductoBusca;
        protected global::System.Web.UI.WebControls.GridView gvProducto;
        protected global::System.Web.UI.WebControls.ObjectDataSource ObjectDataSource1;
        protected global::System.Web.UI.WebControls.Button btnProductoCerrar;
        protected global::AjaxControlToolkit.ModalPopupExtender Panel1_ModalPopupExtender;
        protected global::System.Web.UI.WebControls.Panel Panel2;
        protected global::System.Web.UI.UpdatePanel UpdatePanel6;
        protected global::System.Web.UI.WebControls.TextBox txtEmpleadoBusca;
        protected global::System.Web.UI.WebControls.Button btnEmpleadoBusca;
        protected global::System.Web.UI.WebControls.GridView gvEmpleado;
        protected global::System.Web.UI.WebControls.ObjectDataSource ObjectDataSource2;
        protected global::System.Web.UI.WebControls.Button btnEmpleadoCerrar;
        protected global::AjaxControlToolkit.ModalPopupExtender Panel2_ModalPopupExtender;
        protected global::System.Web.UI.WebControls.Panel Panel3;
        protected global::System.Web.UI.UpdatePanel UpdatePanel7;
        protected global::System.Web.UI.WebControls.TextBox txtClienteBusca;
        protected global::System.Web.UI.WebControls.Button btnClienteBusca;
        protected global::System.Web.UI.WebControls.GridView gvCliente;
        protected global::System.Web.UI.WebControls.ObjectDataSource ObjectDataSource3;
        protected global::System.Web.UI.WebControls.Button btnClienteCerrar;
        protected global::AjaxControlToolkit.ModalPopupExtender Panel3_ModalPopupExtender;
        protected global::System.Web.UI.WebControls.Button Button1;
    }
}
