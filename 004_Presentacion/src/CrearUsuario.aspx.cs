/*
 * Creates a membership user tied to an employee. The DNI is typed inside the CreateUserWizard
 * step, and btnBuscarByDNI looks the employee up through EmpleadoBL, filling the name and a hidden
 * employee id. When the wizard creates the user, those three values are written to the new user's
 * profile. The master page reads DNI and Empleado back from the profile, and the sale form also
 * reads Empleado and codEmpleado.
 */
using System;
using System.Web;
using System.Web.UI;
using System.Web.UI.WebControls;
using BL;
using DOMINIO;

namespace Presentacion
{
    public partial class CrearUsuario : System.Web.UI.Page
    {
        /// <summary>
        /// Recreated in every Page_Load, because page fields are lost between requests.
        /// </summary>
        EmpleadoBL empBL;
        protected void Page_Load(object sender, EventArgs e)
        {
             empBL= new EmpleadoBL();
          
            

        }

        protected void btnBuscarByDNI_Click(object sender, EventArgs e)
        {
            
                // These controls sit in the wizard step's template, so they are found by id inside
                // its container rather than through designer fields.
                TextBox txtDni = CreateUserWizard1.CreateUserStep.ContentTemplateContainer.FindControl("txtDni") as TextBox;
                TextBox txtPersonal = CreateUserWizard1.CreateUserStep.ContentTemplateContainer.FindControl("txtPersonal") as TextBox;
                HiddenField hiCodEmpleado = CreateUserWizard1.CreateUserStep.ContentTemplateContainer.FindControl("hiCodEmpleado") as HiddenField;

                int dni;
                // A non-numeric DNI skips the lookup. In that case, or when no employee matches,
                // the name and hidden id are cleared so no earlier employee is kept.
                Empleado empl = int.TryParse(txtDni.Text, out dni) ? empBL.BuscarEmpleadoPorDni(dni) : null;
                if (empl == null) { txtPersonal.Text = ""; hiCodEmpleado.Value = ""; return; }
                txtPersonal.Text = empl.NombreCompleto;
                hiCodEmpleado.Value = empl.Id.ToString();

        }

        protected void btnBuscar_Click(object sender, EventArgs e)
        {
            TextBox txtusername = CreateUserWizard1.CreateUserStep.ContentTemplateContainer.FindControl("UserName") as TextBox;

            if (txtusername != null)
            {
                lblUserName.Text = txtusername.Text;
            }
        }

        protected void CreateUserWizard1_CreatedUser(object sender, EventArgs e)
        {
            TextBox txtDni = CreateUserWizard1.CreateUserStep.ContentTemplateContainer.FindControl("txtDni") as TextBox;
            TextBox txtPersonal = CreateUserWizard1.CreateUserStep.ContentTemplateContainer.FindControl("txtPersonal") as TextBox;
            HiddenField hiCodEmpleado = CreateUserWizard1.CreateUserStep.ContentTemplateContainer.FindControl("hiCodEmpleado") as HiddenField;

            // Passing true builds the profile of the just-created user as an authenticated one.
            // All three values are stored as text, codEmpleado included.
            System.Web.Profile.ProfileBase profile = System.Web.Profile.ProfileBase.Create(CreateUserWizard1.UserName, true);
            profile.SetPropertyValue("codEmpleado", hiCodEmpleado.Value);
            profile.SetPropertyValue("DNI", txtDni.Text);
            profile.SetPropertyValue("Empleado", txtPersonal.Text);


            // Without Save the values would not be persisted.
            profile.Save();
        }

    }
}
