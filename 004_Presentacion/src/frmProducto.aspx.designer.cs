namespace Presentacion
{
    public partial class frmProducto
    {
        protected global::System.Web.UI.WebControls.FormView FormView1;
        protected global::System.Web.UI.WebControls.ObjectDataSource ObjectDataSource1;
        protected global::System.Web.UI.WebControls.ValidationSummary vsErrores;
    }
}
