namespace Presentacion
{
    public partial class AdminRoles
    {
        protected global::System.Web.UI.WebControls.Label lblUsuario;
        protected global::System.Web.UI.WebControls.ListBox lbRoles;
        protected global::System.Web.UI.WebControls.Button btnAgregar;
        protected global::System.Web.UI.WebControls.Button btnQuitar;
        protected global::System.Web.UI.WebControls.ListBox lbRolesForUser;
        protected global::System.Web.UI.WebControls.TextBox txtNewRol;
        protected global::System.Web.UI.WebControls.Button btnCrearRol;
        protected global::System.Web.UI.WebControls.Label lblMsgError;
    }
}
