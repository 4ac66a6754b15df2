/*
 * Shows and edits a single supplier through FormView1 and ObjectDataSource1, for users in compras
 * or RecursosHumanos only. The acc query value editar opens edit mode, and eliminar shows the
 * record and deletes it on postback. Every finished insert, update or delete returns to the
 * supplier list.
 */
using System;
using System.Web;
using System.Web.UI;
using System.Web.UI.WebControls;

namespace Presentacion
{
    public partial class frmProveedor : System.Web.UI.Page
    {
        protected void Page_Load(object sender, EventArgs e)
        {

            if (!User.IsInRole("compras")&& !User.IsInRole("RecursosHumanos"))
            {
                // The redirect ends the response, so other users never reach the mode handling
                // below.
                Response.Redirect("Default.aspx");
            }

            if (!User.IsInRole("compras")&& !User.IsInRole("RecursosHumanos")) FormView1.Visible = false;


            Object acc = Request.QueryString["acc"];
            if (acc != null)
            {
                if (acc.ToString() == "editar")
                {
                    FormView1.ChangeMode(FormViewMode.Edit);
                }
                // The link shows the record; it is deleted when its Eliminar button posts back.
                if (acc.ToString() == "eliminar") FormView1.ChangeMode(FormViewMode.ReadOnly);
                if (acc.ToString() == "eliminar" && IsPostBack)
                {
                    // With DataObjectTypeName cleared, Delete builds its call from the data
                    // source's delete parameters instead of from a supplier object.
                    ObjectDataSource1.DataObjectTypeName = "";
                    ObjectDataSource1.Delete();
                    Response.Redirect("frmGestionarProveedor.aspx");
                }
            }
        }

        protected void FormView1_ItemUpdated(object sender, FormViewUpdatedEventArgs e)
        {
            Response.Redirect("frmGestionarProveedor.aspx");
        }

        protected void FormView1_ItemInserted(object sender, FormViewInsertedEventArgs e)
        {
            Response.Redirect("frmGestionarProveedor.aspx");
        }
    }
}
