/*
 * Builds a purchase order and a sale through the site. Each test makes the partner, opens a new
 * document, picks the partner from a search grid, and hands over to Armar, which adds and edits
 * lines and saves. The saved document is found in its list by the Fila pattern, whose group gives
 * its Id. It is reopened by that Id, checked by AbiertoConSusLineas, deactivated, and found again
 * with its checkbox now disabled. CadaUsuarioArmaSuPropioPedido checks that two users building
 * orders at the same time keep separate lines and totals.
 */
using System.Text.RegularExpressions;
using Xunit;

namespace Presentacion.Tests
{
    // An order and a sale made line by line, saved, listed, edited, deactivated.
    public class PedidoVentaTest
    {
        [Fact]
        public void PedidoSeArmaGuardaEditaYDesactiva()
        {
            var nav = Navegador.EnRol("COMPRAS", "compras");
            nav.Get("frmProveedor.aspx");
            nav.Post("RucTextBox=20600000009", "RazonSocialTextBox=Agro Andes", "DireccionTextBox=Huancayo", "InsertButton=x");
            nav.Get("frmGestionarPedido.aspx");
            nav.Post("btnNuevo=x");
            // Nuevo is expected to fill in the name of the employee tied to the signed-in COMPRAS
            // user.
            Assert.Contains("value=\"Maria Lopez\"", nav.Html);
            nav.Post("txtProveedorBusca=Agro Andes", "btnProvedorBusca=x");
            // Select$0 posts back as the first row's select link of the supplier grid would.
            nav.PostBack("gvProveedor", "Select$0");

            Armar(nav, "gvCantPed", "el pedido", "Quinua", "Maca", "Kiwicha");
            nav.Get("frmGestionarPedido.aspx");
            nav.Post("txtBusca=agro", "btnBuscar=x");
            // Employee Id 1 is expected for COMPRAS, and "checked" means the saved order is
            // active. The first matching row gives the Id.
            string id = Regex.Match(nav.Html, Fila("IdPed", "Agro Andes", "1", "checked")).Groups[1].Value;

            nav.Get("frmPedido.aspx?acc=editar&IdPed=" + id);
            Assert.Contains("value=\"Agro Andes\"", nav.Html);
            AbiertoConSusLineas(nav);
            // The search that follows is posted from the page that Desactivar leaves, which must
            // carry the list's search box.
            nav.Post("btnDesactivar=x");
            nav.Post("txtBusca=Agro", "btnBuscar=x");
            Assert.Equal(id, Regex.Match(nav.Html, Fila("IdPed", "Agro Andes", "1", "disabled")).Groups[1].Value);
        }

        [Fact]
        public void VentaSeArmaGuardaEditaYDesactiva()
        {
            var nav = Navegador.EnRol("VENTAS", "ventas");
            nav.Get("frmCliente.aspx");
            nav.Post("NombresCompTextBox=Bodega Sol", "DniRucTextBox=20500000005", "DireccionTextBox=Puno", "EmailTextBox=sol@mail.pe", "TelefonoTextBox=951", "InsertButton=x");
            nav.Get("frmGestionarVenta.aspx");
            nav.Post("btnNuevaVenta=x");
            Assert.Contains("value=\"Lucia Perez\"", nav.Html);
            nav.Post("txtClienteBusca=Bodega Sol", "btnClienteBusca=x");
            nav.PostBack("gvCliente", "Select$0");

            // The detail grid's quantity box is named txtCantGv here and gvCantPed for orders.
            Armar(nav, "txtCantGv", "la venta", "Panela", "Cacao", "Cafe");
            nav.Get("frmGestionarVenta.aspx");
            nav.Post("txtBusca=bodega", "btnBuscar=x");
            // Employee Id 3 is expected for VENTAS.
            string id = Regex.Match(nav.Html, Fila("IdVent", "Bodega Sol", "3", "checked")).Groups[1].Value;

            nav.Get("frmVenta.aspx?acc=editar&IdVent=" + id);
            Assert.Contains("value=\"Bodega Sol\"", nav.Html);
            AbiertoConSusLineas(nav);
            nav.Post("btnDesactivar=x");
            nav.Post("txtBusca=Bodega", "btnBuscar=x");
            Assert.Equal(id, Regex.Match(nav.Html, Fila("IdVent", "Bodega Sol", "3", "disabled")).Groups[1].Value);
        }

        [Fact]
        public void CadaUsuarioArmaSuPropioPedido()
        {
            var uno = Navegador.EnRol("COMPRAS", "compras");
            // ALMACEN is also put in compras, so two compras users work side by side.
            var otro = Navegador.EnRol("ALMACEN", "compras");
            var almacen = Navegador.EnRol("almacenero", "almacen");
            foreach (string producto in new[] { "Avena=2", "Trigo=3" })
            {
                almacen.Get("frmProducto.aspx");
                almacen.Post("DescripcionTextBox=" + producto.Split('=')[0], "PrecioTextBox=" + producto.Split('=')[1], "InsertButton=x");
            }
            uno.Get("frmPedido.aspx?acc=nuevo");
            // Each Navegador has its own cookies, so the two new orders live in separate sessions.
            otro.Get("frmPedido.aspx?acc=nuevo");
            uno.Post("txtProductoBusca=Avena", "btnProductoBusca=x");
            uno.PostBack("gvProducto", "Select$0");
            otro.Post("txtProductoBusca=Trigo", "btnProductoBusca=x");
            otro.PostBack("gvProducto", "Select$0");
            // Avena at 2 times 1 gives 2.00 and Trigo at 3 times 1 gives 3.00. A line list shared
            // between the sessions would total 5.00 instead.
            Assert.Matches("lblTotal\">2.00<", uno.Post("txtProductoCant=1", "btnAgregar=x"));
            Assert.Matches("lblTotal\">3.00<", otro.Post("txtProductoCant=1", "btnAgregar=x"));

            // Without acc no order is open, and saving must be refused with a message.
            uno.Get("frmPedido.aspx");
            Assert.Contains("Abra un pedido o pulse Nuevo", uno.Post("btnGuardar=x"));
        }

        // Adds three new products and the first again, then changes the second's quantity, removes the
        // third and saves: 2 x 9.50 + 3 x 12.00 = 55.00.
        static void Armar(Navegador nav, string cantidad, string documento, string uno, string dos, string tres)
        {
            // Agregar is refused when no product is selected, with or without a quantity.
            nav.Post("btnAgregar=x");
            Assert.Contains("Ingrese un producto para agregarlo", nav.Html);
            nav.Post("txtProductoCant=1", "btnAgregar=x");
            Assert.Contains("Ingrese un producto para agregarlo", nav.Html);
            // The three products are made fresh at 9.5, 12 and 3 by a separate almacen user, so
            // the document's session is untouched.
            var almacen = Navegador.EnRol("almacenero", "almacen");
            foreach (string producto in new[] { uno + "=9.5", dos + "=12", tres + "=3" })
            {
                almacen.Get("frmProducto.aspx");
                almacen.Post("DescripcionTextBox=" + producto.Split('=')[0], "PrecioTextBox=" + producto.Split('=')[1], "InsertButton=x");
            }
            // The four lines are uno x2, dos x1, tres x4, then uno again. The repeat must be
            // refused with "ya se encuentra".
            foreach (string linea in new[] { uno + "=2", dos + "=1", tres + "=4", uno + "=2" })
            {
                nav.Post("txtProductoBusca=" + linea.Split('=')[0], "btnProductoBusca=x");
                nav.PostBack("gvProducto", "Select$0");
                nav.Post("txtProductoCant=" + linea.Split('=')[1], "btnAgregar=x");
            }
            Assert.Contains("El producto ya se encuentra en " + documento, nav.Html);
            // Actualizar$1 is the second data row. ctl03 is that row's naming container in the
            // GridView, after the header's ctl01 and the first row's ctl02, so this sets its
            // quantity to 3.
            nav.PostBack("gvDetalle", "Actualizar$1", "ctl03$" + cantidad + "=3");
            nav.PostBack("gvDetalle", "Quitar$2");
            // The total is expected as currency with ¤, the invariant culture's currency sign.
            Assert.Contains("¤55.00", nav.Html);
            nav.Post("btnGuardar=x");
        }

        // A list row of a 55.00 document of the employee, active when its checkbox's last attribute is
        // "checked", inactive when it is "disabled"; group 1 is its Id.
        static string Fila(string clave, string socio, string idEmpleado, string activo)
        {
            // This matches a row whose Id is in the edit link, then the partner, a number, any
            // text, the 55.00 total, the employee Id and a number. The row ends in a checkbox
            // input whose last attribute is activo="activo".
            return clave + "=(\\d+)\">Editar</a></td><td>" + socio + "</td><td>\\d+</td><td>[^<]*</td><td>55.00</td><td>" + idEmpleado
                + "</td><td>\\d+</td><td><span[^>]*><input[^>]*" + activo + "=\"" + activo + "\" />";
        }

        static void AbiertoConSusLineas(Navegador nav)
        {
            // The reopened page must list the 9.50 line before the 12.00 line, each with a number
            // and a capitalised one-word name. (.|\n)* lets the match span lines.
            Assert.Matches("<td>\\d+</td><td>[A-Z][a-z]+</td><td>9.50</td>(.|\\n)*<td>\\d+</td><td>[A-Z][a-z]+</td><td>12.00</td>", nav.Html);
            Assert.Contains("¤55.00", nav.Html);
        }
    }
}
