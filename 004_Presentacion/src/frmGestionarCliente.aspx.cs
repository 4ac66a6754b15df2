/*
 * Client list page for users in ventas or RecursosHumanos. Other users are sent to Default.aspx,
 * and the new-client button opens the empty client form.
 */
using System;
using System.Web;
using System.Web.UI;
using System.Web.UI.WebControls;

namespace Presentacion
{
    public partial class frmGestionarCliente : System.Web.UI.Page
    {
        protected void Page_Load(object sender, EventArgs e)
        {

            if (!User.IsInRole("ventas")&& !User.IsInRole("RecursosHumanos"))
            {
                GridView1.Visible = false;
                txtBusca.Visible = false;
                btnBuscar.Visible = false;
                btnNuevoCliente.Visible = false;
                Label1.Visible = false;

                // The redirect ends the response, so the page is not rendered for these users.
                Response.Redirect("Default.aspx");
            }
        }

        protected void btnNuevoCliente_Click(object sender, EventArgs e)
        {
            Response.Redirect("frmCliente.aspx");
        }
    }

}
