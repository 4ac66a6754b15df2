/*
 * Shows the signed-in user's DNI and employee name from the profile in the master page header.
 */
using System;
using System.Web;
using System.Web.UI;
using System.Web.UI.WebControls;

namespace Presentacion
{
    public partial class SiteMaster : MasterPage
    {

        protected void Page_Load(object sender, EventArgs e)
        {
            System.Web.Profile.ProfileBase profile = HttpContext.Current.Profile;
            // Absent values concatenate as empty text, giving just " - ".
            lblUsuario.Text = profile.GetPropertyValue("DNI") + " - " + profile.GetPropertyValue("Empleado");
        }
    }
}
