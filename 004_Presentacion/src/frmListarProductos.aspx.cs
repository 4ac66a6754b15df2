/*
 * Product list for users in the compras or ventas role.
 */
using System;
using System.Web;
using System.Web.UI;
using System.Web.UI.WebControls;

namespace Presentacion
{
    public partial class frmListarProductos : System.Web.UI.Page
    {
        protected void Page_Load(object sender, EventArgs e)
        {
            // A user in neither role has the list hidden and is redirected to Default.aspx.
            if (!User.IsInRole("compras") && !User.IsInRole("ventas"))
            {
                GridView1.Visible = false;
                txtBusca.Visible = false;
                btnBuscar.Visible = false;
                Label1.Visible = false;

                Response.Redirect("Default.aspx");
            }
        }
    }
}
