namespace Presentacion
{
    public partial class CrearUsuario
    {
        protected global::System.Web.UI.WebControls.TextBox txtDni;
        protected global::System.Web.UI.WebControls.Button btnBuscarByDNI;
        protected global::System.Web.UI.WebControls.TextBox TextBox1;
        protected global::System.Web.UI.WebControls.Button btnBuscar;
        protected global::System.Web.UI.WebControls.Label lblUserName;
        protected global::System.Web.UI.WebControls.CreateUserWizard CreateUserWizard1;
        protected global::System.Web.UI.WebControls.CreateUserWizardStep CreateUserWizardStep1;
        protected global::System.Web.UI.WebControls.CompleteWizardStep CompleteWizardStep1;
    }
}
