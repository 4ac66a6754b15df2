/*
 * Role assignment page for the user named in the user query value, open only to RecursosHumanos.
 * On first load it fills one list with the user's roles and another with every role the user
 * lacks, and it disables the add or remove button when that button's source list is empty. Each
 * button changes role membership or creates a role through the Roles API, then redirects to
 * AdminRoles.aspx for the same user.
 */
using System;
using System.Linq;
using System.Web;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.Security;

namespace Presentacion
{
    public partial class AdminRoles : System.Web.UI.Page
    {
        protected void Page_Load(object sender, EventArgs e)
        {
            if (!User.IsInRole("RecursosHumanos"))
            {
                // The redirect ends the response, so other users never load any role data.
                Response.Redirect("Default.aspx");
            }
            if (!Page.IsPostBack) // PARA QUE SE EJECUTE LA PRIMERA VEZ
            {
                Object user = Request.QueryString["user"];
                if (user != null) // PARA EVITAR ERRORES
                {
                    // The label writes its text as it is, so it holds the name HTML-encoded.
                    lblUsuario.Text = HttpUtility.HtmlEncode(user.ToString());
                    // SELECCIONAR LOS ROLES QUE TIENE EL USUARIO
                    string[] rolesUsuario = Roles.GetRolesForUser(user.ToString());
                    lbRolesForUser.DataSource = rolesUsuario;
                    lbRolesForUser.DataBind();
                    // SELECCIONAR TODOS LOS ROLES DEL SISTEMA
                    string[] rolesTodos = Roles.GetAllRoles();
                    // LINQ PARA DEVOLVER UNICAMENTE ROLES QUE NO TENGA
                    var roles = rolesTodos.Except(rolesUsuario);
                    // For example, with all roles compras, ventas and almacen and the user only in
                    // ventas, lbRoles lists compras and almacen.
                    lbRoles.DataSource = roles;
                    lbRoles.DataBind();
                    // Disabling a button keeps it from being clicked with nothing to pick, and the
                    // click handlers also check for a selected item.
                    if (lbRoles.Items.Count == 0)
                    {
                        btnAgregar.Enabled = false;
                    }
                    if (lbRolesForUser.Items.Count == 0)
                    {
                        btnQuitar.Enabled = false;
                    }
                }
            }
        }

        protected void btnAgregar_Click(object sender, EventArgs e)
        {
            // PARA EVITAR ERROR DE ITEM SELECCIONADO
            if (lbRoles.SelectedItem != null)
            {
                // HtmlDecode undoes the encoding kept in the label, so the Roles API gets the
                // plain user name.
                Roles.AddUserToRole(HttpUtility.HtmlDecode(lblUsuario.Text), lbRoles.SelectedItem.Text);
                Response.Redirect("AdminRoles.aspx?user=" + HttpUtility.HtmlDecode(lblUsuario.Text));
            }
        }

        protected void btnQuitar_Click(object sender, EventArgs e)
        {
            if (lbRolesForUser.SelectedItem != null)
            {
                // Removes the selected role from the decoded user name, then reloads for that
                // user.
                Roles.RemoveUserFromRole(HttpUtility.HtmlDecode(lblUsuario.Text), lbRolesForUser.SelectedItem.Text);
                Response.Redirect("AdminRoles.aspx?user=" + HttpUtility.HtmlDecode(lblUsuario.Text));
            }

        }

        protected void btnCrearRol_Click(object sender, EventArgs e)
        {
            // RoleExists guards CreateRole, so an existing role name is reported in lblMsgError
            // instead of reaching CreateRole.
            if (!Roles.RoleExists(txtNewRol.Text))
            {
                Roles.CreateRole(txtNewRol.Text);
                Response.Redirect("AdminRoles.aspx?user=" + HttpUtility.HtmlDecode(lblUsuario.Text));
            }
            else
            {
                lblMsgError.Text = "El Rol ya Existe";
            }
        }
    }
}
