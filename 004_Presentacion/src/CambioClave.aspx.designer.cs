namespace Presentacion
{
    public partial class CambioClave
    {
        protected global::System.Web.UI.WebControls.ChangePassword ChangePassword1;
    }
}
