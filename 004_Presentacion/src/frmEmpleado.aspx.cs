/*
 * Insert and edit page for an employee record bound through FormView1, open only to the
 * RecursosHumanos role. The acc query value editar switches the form to edit mode, and a finished
 * insert or update returns to the employee list.
 */
using System;
using System.Web;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Data.SqlClient;
using System.Data.Sql;
using BL;

namespace Presentacion
{
    public partial class frmEmpleado : System.Web.UI.Page
    {
        private EmpleadoBL empBL;
       
        //efectua cuando se ejecuta la apertura de la pagina
        protected override void OnInit(EventArgs e)
        {
            base.OnInit(e);
            // OnInit runs for each page instance, so every request gets its own EmpleadoBL.
            empBL = new EmpleadoBL();
        }

        protected void Page_Load(object sender, EventArgs e)
        {
            if (!User.IsInRole("RecursosHumanos"))
            {
                Response.Redirect("Default.aspx");
            }

            Object acc = Request.QueryString["acc"];
            if (acc != null)
            {
                if (acc.ToString() == "editar")
                {
                    FormView1.ChangeMode(FormViewMode.Edit);
                }
            }
        }

        protected void FormView1_ItemUpdated(object sender, FormViewUpdatedEventArgs e)
        {
            Response.Redirect("frmGestionarEmpleado.aspx");
        }

        protected void FormView1_ItemInserted(object sender, FormViewInsertedEventArgs e)
        {
            Response.Redirect("frmGestionarEmpleado.aspx");
        }
        
    }
}
