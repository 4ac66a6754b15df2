/*
 * Shows and edits a single client record through FormView1 and ObjectDataSource1, for users in the
 * ventas or RecursosHumanos roles only. The acc query value picks the form mode: editar opens edit
 * mode, and eliminar shows the record read-only and deletes it on the next postback. A finished
 * insert or update returns to the client list. The insert and update button handlers fill the
 * client type text box from the length of the entered DNI or RUC.
 */
using System;
using System.Web;
using System.Web.UI;
using System.Web.UI.WebControls;
using DOMINIO;

namespace Presentacion
{
    public partial class frmCliente : System.Web.UI.Page
    {
        Cliente cli;

        protected void Page_Load(object sender, EventArgs e)
        {
            if (!User.IsInRole("ventas") && !User.IsInRole("RecursosHumanos"))
            {
                // Response.Redirect ends the response here, so users outside both roles never
                // reach the rest of the method.
                Response.Redirect("Default.aspx");
            }

            if (!User.IsInRole("ventas") && !User.IsInRole("RecursosHumanos")) FormView1.Visible = false;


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
                    // source's delete parameters instead of from a client object.
                    ObjectDataSource1.DataObjectTypeName = "";
                    ObjectDataSource1.Delete();
                    Response.Redirect("frmGestionarCliente.aspx");
                }
            }

        }

        protected void FormView1_ItemUpdated(object sender, FormViewUpdatedEventArgs e)
        {
            Response.Redirect("frmGestionarCliente.aspx");
        }

        protected void FormView1_ItemInserted(object sender, FormViewInsertedEventArgs e)
        {
            Response.Redirect("frmGestionarCliente.aspx");
        }

        protected void InsertButton_Click(object sender, EventArgs e)
        {
            TextBox txtTipoCliente = FormView1.FindControl("TipoClienteTextBox") as TextBox;
            TextBox txtDniRuc = FormView1.FindControl("DniRucTextBox") as TextBox;
            
            // Eleven characters give Juridico and eight give Natural; any other length, say 10,
            // clears the type.
            if (txtDniRuc.Text.Length == 11)
            {
                txtTipoCliente.Text = "Juridico";
            }
            else if (txtDniRuc.Text.Length == 8)
            {
                txtTipoCliente.Text = "Natural";
            }
            else
                txtTipoCliente.Text = "";
        }

        /// <summary>
        /// Applies the same length rule as InsertButton_Click, finding the text boxes in the
        /// FormView's current template.
        /// </summary>
        protected void UpdateButton_Click(object sender, EventArgs e)
        {
            TextBox txtTipoCliente = FormView1.FindControl("TipoClienteTextBox") as TextBox;
            TextBox txtDniRuc = FormView1.FindControl("DniRucTextBox") as TextBox;

            if (txtDniRuc.Text.Length == 11)
            {
                txtTipoCliente.Text = "Juridico";
            }
            else if (txtDniRuc.Text.Length == 8)
            {
                txtTipoCliente.Text = "Natural";
            }
            else
                txtTipoCliente.Text = "";
        }
    }

}
