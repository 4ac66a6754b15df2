/*
 * Exercises the account pages through Navegador. The tests cover signing out and in with right and
 * wrong passwords, registration that returns to ReturnUrl, a password change on both change pages,
 * and the profile line the master page shows. They also cover the about and site map pages, staff
 * user creation by DNI, the user list, and the role administration page. Navegador.Como creates
 * each user on first use and signs in afterwards, so the tests can run in any order.
 */
using Xunit;

namespace Presentacion.Tests
{
    // Sign-in, accounts, profiles, users and roles, through the site as a browser uses it.
    public class SitioTest
    {
        [Fact]
        public void EntraSaleYRechazaClaveErrada()
        {
            var nav = Navegador.Como("ana");
            // The empty argument clicks the login status's sign-out link.
            nav.PostBack("HeadLoginStatus$ctl00", "");
            Assert.Contains("Iniciar sesión", nav.Html);

            // A wrong password must keep the browser on Login.aspx and signed out.
            nav.Entrar("ana", "otraclave");
            Assert.Contains("Login.aspx", nav.Url);
            Assert.DoesNotContain("Cerrar sesión", nav.Html);

            nav.Entrar("ana");
            Assert.Contains("Cerrar sesión", nav.Html);
        }

        [Fact]
        public void RegistroEntraYVuelveAReturnUrl()
        {
            var nav = new Navegador();
            nav.Get("Account/Register.aspx?ReturnUrl=%2fAbout.aspx");
            nav.Post("UserName=beto", "Password=" + Navegador.Clave, "ConfirmPassword=" + Navegador.Clave, "Email=beto@kardex.pe", "StepNextButtonButton=x");
            // Registration must sign the new user in and follow ReturnUrl to About.aspx, with the
            // user name in the header.
            Assert.EndsWith("/About.aspx", nav.Url);
            Assert.Contains(">beto</span>", nav.Html);
        }

        [Fact]
        public void CambiaLaClaveEnAmbasPaginas()
        {
            var nav = Navegador.Como("carla");
            nav.Get("Account/ChangePassword.aspx");
            nav.Post("CurrentPassword=" + Navegador.Clave, "NewPassword=nueva123", "ConfirmNewPassword=nueva123", "ChangePasswordPushButton=x");
            // Continue on the success view is expected to lead to ChangePasswordSuccess.aspx.
            nav.Post("ContinuePushButton=x");
            Assert.EndsWith("/Account/ChangePasswordSuccess.aspx", nav.Url);

            nav.Get("CambioClave.aspx");
            // This changes the password back to Clave so later sign-ins as carla work. A fresh
            // Navegador then proves the old password is accepted again.
            nav.Post("CurrentPassword=nueva123", "NewPassword=" + Navegador.Clave, "ConfirmNewPassword=" + Navegador.Clave, "ChangePasswordPushButton=x");
            Assert.Contains("Your password has been changed!", nav.Html);
            Assert.Contains("Cerrar sesión", new Navegador().Entrar("carla"));
        }

        [Fact]
        public void ElMaestroMuestraElPerfilQueGuardaDefault()
        {
            // An anonymous visit to Default.aspx comes first; ALMACEN's About page must then show
            // its profile's DNI and name.
            new Navegador().Get("Default.aspx");
            Assert.Contains("12345678 - Rosa Diaz", Navegador.Como("ALMACEN").Get("About.aspx"));
        }

        [Fact]
        public void AcercaDeYMapaDelSitio()
        {
            var nav = new Navegador();
            Assert.Contains("Kardex lleva los clientes", nav.Get("About.aspx"));
            Assert.Contains("frmGestionarPedido.aspx", nav.Get("frmMapaWeb.aspx"));
            Assert.Contains("WebSiteMapTreeView", nav.Html);
        }

        [Fact]
        public void CreaUnUsuarioDelPersonalConSuPerfil()
        {
            var rrhh = Navegador.Como("RRHH");
            rrhh.Get("CrearUsuario.aspx");
            // An empty DNI keeps the create page open.
            rrhh.Post("txtDni=", "btnBuscarByDNI=x");
            Assert.Contains("<h2>Crear usuario</h2>", rrhh.Html);
            rrhh.Post("txtDni=22222222", "btnBuscarByDNI=x");
            Assert.Contains("value=\"Carla Rios\"", rrhh.Html);
            // RRHH's own name stays in the header, so the creator stays signed in after making the
            // user.
            rrhh.Post("UserName=crios", "Password=" + Navegador.Clave, "StepNextButtonButton=x");
            Assert.Contains(">RRHH</span>", rrhh.Html);

            Assert.Contains("22222222 - Carla Rios", new Navegador().Entrar("crios"));
        }

        [Fact]
        public void ListaLosUsuariosConSuPaginaDeRoles()
        {
            // dario is created only so that the list has a user to link.
            Navegador.Como("dario");
            Assert.Contains("href=\"AdminRoles.aspx?user=dario\"", Navegador.Como("RRHH").Get("ListarUsuarios.aspx"));
        }

        [Fact]
        public void AdministraLosRolesDeUnUsuario()
        {
            var elena = Navegador.Como("elena");
            elena.Get("AdminRoles.aspx?user=elena");
            // elena without a role of RRHH is sent back to Default.aspx.
            Assert.EndsWith("/Default.aspx", elena.Url);

            Navegador.EnRol("elena", "almacen");
            var rrhh = Navegador.Como("RRHH");
            rrhh.Get("AdminRoles.aspx?user=elena");
            Assert.Matches("lbRolesForUser.*>almacen<", rrhh.Html.Replace("\n", ""));

            // Creating a role that exists must be refused.
            rrhh.Post("txtNewRol=almacen", "btnCrearRol=x");
            Assert.Contains("El Rol ya Existe", rrhh.Html);

            rrhh.Post("lbRolesForUser=almacen", "btnQuitar=x");
            Assert.DoesNotMatch("lbRolesForUser.*>almacen<", rrhh.Html.Replace("\n", ""));

            Navegador.Como("Tom&Jerry");
            // A name with & must be URL-encoded in the query and HTML-encoded in the page.
            Assert.Contains(">Tom&amp;Jerry</span>", rrhh.Get("AdminRoles.aspx?user=Tom%26Jerry"));
        }
    }
}
