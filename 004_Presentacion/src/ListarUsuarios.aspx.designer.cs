namespace Presentacion
{
    public partial class ListarUsuarios
    {
        protected global::System.Web.UI.WebControls.GridView gvUsuarios;
    }
}
