/*
 * Binds every membership user to the grid on each request, postbacks included.
 */
using System;
using System.Web;
using System.Web.UI;
using System.Web.UI.WebControls;

namespace Presentacion
{
    public partial class ListarUsuarios : System.Web.UI.Page
    {
        protected void Page_Load(object sender, EventArgs e)
        {
            gvUsuarios.DataSource = System.Web.Security.Membership.GetAllUsers();
            gvUsuarios.DataBind();
        }
    }
}
