/*
 * Drives the catalogue pages through Navegador, signed in under the role each page asks for. Each
 * test inserts a record on a form page, finds its code with the list page's search, then edits or
 * deletes it by that code and searches again. Buscar is the shared step. It loads a list page,
 * posts a name search and takes the first edit link's code, and it leaves nav.Html on the result
 * so callers can assert on the rows. A failed insert gives an empty code to every later step. The
 * last test checks that a page the user's role does not allow sends the user back to Default.aspx.
 */
using System.Text.RegularExpressions;
using Xunit;

namespace Presentacion.Tests
{
    // The list and form pages of customers, employees, suppliers, products.
    public class CatalogoTest
    {
        // The code that a list page's search by name finds, or "" when it finds none.
        static string Buscar(Navegador nav, string lista, string nombre)
        {
            nav.Get(lista);
            // Only the search box and button are given; Navegador fills the list form's other
            // fields from the page just loaded.
            nav.Post("txtBusca=" + nombre, "btnBuscar=x");
            // The link appears HTML-encoded in the page, hence &amp;. Only the first link counts,
            // and with no match Groups[1].Value is "", which is how a deleted record shows.
            return Regex.Match(nav.Html, "acc=editar&amp;codigo=(\\d+)").Groups[1].Value;
        }

        [Fact]
        public void ClienteTomaSuTipoDelDniRuc()
        {
            var nav = Navegador.EnRol("vendedor", "ventas");
            nav.Get("frmCliente.aspx");
            nav.Post("NombresCompTextBox=Rosa Quispe", "DniRucTextBox=41234567", "DireccionTextBox=Cusco", "EmailTextBox=rq@mail.pe", "TelefonoTextBox=984000111", "InsertButton=x");
            // The lower-case search must still find "Rosa Quispe". The list is expected to type an
            // 8-digit DniRuc as Natural.
            string codigo = Buscar(nav, "frmGestionarCliente.aspx", "quispe");
            Assert.Contains("<td>Natural</td>", nav.Html);

            nav.Get("frmCliente.aspx?acc=editar&codigo=" + codigo);
            // Only DniRuc changes, to 11 digits, which is expected to give Juridico. The other
            // fields keep what the edit form loaded, and the full row check after the search
            // relies on that.
            nav.Post("DniRucTextBox=20412345671", "UpdateButton=x");
            Assert.Equal(codigo, Buscar(nav, "frmGestionarCliente.aspx", "Quispe"));
            Assert.Contains("<td>20412345671</td><td>Cusco</td><td>rq@mail.pe</td><td>984000111</td><td>Juridico</td>", nav.Html);

            nav.Get("frmCliente.aspx?acc=eliminar&codigo=" + codigo);
            // The delete page asks for confirmation by name before the delete button is posted.
            Assert.Contains("¿Eliminar Rosa Quispe?", nav.Html);
            nav.Post("DeleteButton=x");
            Assert.Equal("", Buscar(nav, "frmGestionarCliente.aspx", "Quispe"));
        }

        [Fact]
        public void EmpleadoSeCreaYEdita()
        {
            // Como only registers or signs in and gives no role, so RRHH as it stands is expected
            // to reach the employee pages.
            var nav = Navegador.Como("RRHH");
            nav.Get("frmEmpleado.aspx");
            nav.Post("NombreCompletoTextBox=Pedro Salas", "DniTextBox=66666666", "InsertButton=x");
            string codigo = Buscar(nav, "frmGestionarEmpleado.aspx", "Salas");

            nav.Get("frmEmpleado.aspx?acc=editar&codigo=" + codigo);
            nav.Post("NombreCompletoTextBox=Pedro Salas Ruiz", "UpdateButton=x");
            Assert.Equal(codigo, Buscar(nav, "frmGestionarEmpleado.aspx", "Ruiz"));
            Assert.Contains("<td>66666666</td>", nav.Html);
        }

        [Fact]
        public void ProveedorSeCreaEditaYElimina()
        {
            var nav = Navegador.EnRol("comprador", "compras");
            nav.Get("frmProveedor.aspx");
            nav.Post("RucTextBox=20600000001", "RazonSocialTextBox=Papelera Norte", "DireccionTextBox=Trujillo", "InsertButton=x");
            string codigo = Buscar(nav, "frmGestionarProveedor.aspx", "Papelera");

            nav.Get("frmProveedor.aspx?acc=editar&codigo=" + codigo);
            nav.Post("DireccionTextBox=Chiclayo", "UpdateButton=x");
            // The returned code is not needed; the call only loads the list so nav.Html holds the
            // edited row.
            Buscar(nav, "frmGestionarProveedor.aspx", "Papelera");
            Assert.Contains("<td>Chiclayo</td>", nav.Html);

            nav.Get("frmProveedor.aspx?acc=eliminar&codigo=" + codigo);
            nav.Post("DeleteButton=x");
            Assert.Equal("", Buscar(nav, "frmGestionarProveedor.aspx", "Papelera"));
        }

        [Fact]
        public void ProductoSeValidaCreaEditaYElimina()
        {
            var nav = Navegador.EnRol("almacenero", "almacen");
            nav.Get("frmProducto.aspx");
            // Both the empty description and the non-numeric price must be reported on the same
            // page.
            nav.Post("DescripcionTextBox=", "PrecioTextBox=caro", "InsertButton=x");
            Assert.Contains("Ingrese la descripción", nav.Html);
            Assert.Contains("El precio debe ser un número", nav.Html);

            // This post reuses the form that the rejected insert left in nav.Html.
            nav.Post("DescripcionTextBox=Cuaderno A4", "PrecioTextBox=6.5", "InsertButton=x");
            string codigo = Buscar(nav, "frmGestionarProducto.aspx", "Cuaderno");
            nav.Get("frmProducto.aspx?acc=editar&codigo=" + codigo);
            nav.Post("PrecioTextBox=7.25", "UpdateButton=x");
            Buscar(nav, "frmGestionarProducto.aspx", "Cuaderno");
            Assert.Contains("<td>7.25</td>", nav.Html);

            // A ventas user is expected to see the product on the read-only list; Get returns the
            // page's HTML.
            Assert.Contains("Cuaderno A4", Navegador.EnRol("vendedor", "ventas").Get("frmListarProductos.aspx"));

            nav.Get("frmProducto.aspx?acc=eliminar&codigo=" + codigo);
            nav.Post("DeleteButton=x");
            Assert.Equal("", Buscar(nav, "frmGestionarProducto.aspx", "Cuaderno"));
        }

        [Fact]
        public void SinElRolDeLaPaginaVuelveAlInicio()
        {
            var nav = Navegador.EnRol("vendedor", "ventas");
            foreach (string pagina in new[] { "frmGestionarProducto.aspx", "frmProducto.aspx", "frmGestionarEmpleado.aspx", "frmProveedor.aspx" })
            {
                nav.Get(pagina);
                // Url is set from the final request after HttpClient follows the redirect, so it
                // shows where the user landed.
                Assert.EndsWith("/Default.aspx", nav.Url);
            }
            // A user with no role is turned away even from the product list that ventas may read.
            nav = Navegador.Como("sinrol");
            nav.Get("frmListarProductos.aspx");
            Assert.EndsWith("/Default.aspx", nav.Url);
        }
    }
}
