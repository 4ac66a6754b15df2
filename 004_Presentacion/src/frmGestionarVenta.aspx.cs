/*
 * Sales management entry page for the ventas and RecursosHumanos roles.
 */
using System;
using System.Web;
using System.Web.UI;
using System.Web.UI.WebControls;

namespace Presentacion
{
    public partial class frmGestionarVenta : System.Web.UI.Page
    {
        protected void Page_Load(object sender, EventArgs e)
        {
            // Either role passes; other users are redirected to Default.aspx.
            if (!User.IsInRole("ventas") && !User.IsInRole("RecursosHumanos"))
            {
                GridView1.Visible = false;
                txtBusca.Visible = false;
                btnBuscar.Visible = false;
                btnNuevaVenta.Visible = false;
                Label1.Visible = false;

                Response.Redirect("Default.aspx");
            }
        }

        protected void btnNuevaVenta_Click(object sender, EventArgs e)
        {
            // acc=nuevo makes frmVenta start an empty sale on its first load.
            Response.Redirect("frmVenta.aspx?acc=nuevo");
        }
    }
}
