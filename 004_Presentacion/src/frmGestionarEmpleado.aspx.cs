/*
 * Employee management entry page, open only to the RecursosHumanos role. Nuevo opens
 * frmEmpleado.aspx.
 */
using System;
using System.Web;
using System.Web.UI;
using System.Web.UI.WebControls;
using BL;
using DOMINIO;

namespace Presentacion
{
    public partial class frmGestionarEmpleado : System.Web.UI.Page
    {
        EmpleadoBL empBL = new EmpleadoBL();
      



        protected void Page_Load(object sender, EventArgs e)
        {
            // Other users have the controls hidden and are sent to Default.aspx. Response.Redirect
            // ends the request at that point.
            if ( !User.IsInRole("RecursosHumanos"))
            {
                GridView1.Visible = false;
                txtBusca.Visible = false;
                btnBuscar.Visible = false;
                btnNuevo.Visible = false;
                Label1.Visible = false;

                Response.Redirect("Default.aspx");
            }
        }

        protected void btnBuscar_Click(object sender, EventArgs e)
        {

        }

        protected void btnNuevo_Click(object sender, EventArgs e)
        {
            // Leaves the list for the single-employee form.
            Response.Redirect("frmEmpleado.aspx");
        }
    }
}
