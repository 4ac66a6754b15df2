/*
 * Home page load that creates four named profiles, one per department name, and saves each with an
 * employee code, an identity number and an employee name. It runs on every request to the page,
 * postbacks included, so each load writes the same values again through the configured profile
 * provider.
 */
using System;
using System.Web;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.Security;
using System.Web.Profile;

namespace Presentacion
{
    public partial class Default : System.Web.UI.Page
    {
        protected void Page_Load(object sender, EventArgs e)
        {



            // ProfileBase.Create with a name builds the profile for that user name, and the values
            // only reach the provider store when Save is called.
            ProfileBase perfil_Compras = ProfileBase.Create("COMPRAS");
            perfil_Compras.SetPropertyValue("codEmpleado", "1");
            perfil_Compras.SetPropertyValue("DNI", "11111111");
            perfil_Compras.SetPropertyValue("Empleado", "Maria Lopez");
            perfil_Compras.Save();

            ProfileBase perfil_RRHH = ProfileBase.Create("RRHH");
            perfil_RRHH.SetPropertyValue("codEmpleado", "2");
            perfil_RRHH.SetPropertyValue("DNI", "22222222");
            perfil_RRHH.SetPropertyValue("Empleado", "Carla Rios");
            perfil_RRHH.Save();

            ProfileBase perfil_Ventas = ProfileBase.Create("VENTAS");
            perfil_Ventas.SetPropertyValue("codEmpleado", "3");
            perfil_Ventas.SetPropertyValue("DNI", "33333333");
            perfil_Ventas.SetPropertyValue("Empleado", "Lucia Perez");
            perfil_Ventas.Save();

            // frmPedido reads codEmpleado and Empleado from the current user's profile, so a user
            // logged in under one of these four names gets the code set here as the employee of a
            // new order.
            ProfileBase perfil_Almacen = ProfileBase.Create("ALMACEN");
            perfil_Almacen.SetPropertyValue("codEmpleado", "4");
            perfil_Almacen.SetPropertyValue("DNI", "12345678");
            perfil_Almacen.SetPropertyValue("Empleado", "Rosa Diaz");
            perfil_Almacen.Save();
        }
    }
}
