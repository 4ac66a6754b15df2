/*
 * Exercises the BL classes end to end against a real database: each test saves entities, reads
 * them back by name or code, changes or deletes them and checks what the next read returns. New
 * rows are found again through a name search ending in Single, so each search term must match
 * exactly one row in the table. Orders and sales are built from products made by NuevoProducto,
 * and their totals are summed from the lines before saving.
 */
using System;
using System.Linq;
using DAL;
using DOMINIO;
using Xunit;

namespace BL.Tests
{
    // Through BL as the pages call it, on the Kardex database that VbDeployInstallerTest installs.
    public class BLTest
    {
        [Fact]
        public void ClienteSeGuardaBuscaCambiaYBorra()
        {
            var bl = new ClienteBL();
            // A save that the database refuses gives its connection back: app.config's pool holds one.
            Assert.Throws<Exception>(() => bl.Guardar(new Cliente { NombresComp = "Sin Datos" }));
            bl.Guardar(new Cliente { NombresComp = "Ana Torres", DniRuc = "44444444", Direccion = "Av. Sol 1", Email = "ana@mail.pe", Telefono = "999111222", TipoCliente = "Natural" });
            // A lowercase fragment finds the stored name, so the test needs the name search to
            // accept part of a name regardless of case.
            Cliente cliente = bl.BuscarClientePorNombre("torres").Single();
            Assert.Equal("44444444", bl.BuscarClientePorCodigo(cliente.Id).DniRuc);

            cliente.DniRuc = "20123456789";
            cliente.TipoCliente = "Juridico";
            // The customer now holds the Id read back, and the next assertion expects this save to
            // change that row rather than add one.
            bl.Guardar(cliente);
            Assert.Equal("Juridico", bl.BuscarClientePorCodigo(cliente.Id).TipoCliente);

            bl.DeleteCliente(cliente.Id);
            Assert.Empty(bl.BuscarClientePorNombre("Torres"));
            // After the delete the code lookup throws ArgumentOutOfRangeException instead of
            // returning null as the product lookup does.
            Assert.Throws<ArgumentOutOfRangeException>(() => bl.BuscarClientePorCodigo(cliente.Id));
        }

        [Fact]
        public void EmpleadoSeGuardaBuscaYCambia()
        {
            var bl = new EmpleadoBL();
            // No delete follows, so this employee stays in the database after the test.
            bl.Guardar(new Empleado { NombreCompleto = "Jose Ramos", Dni = "55555555" });
            // The Dni goes in as the number 55555555, while Empleado.Dni holds text.
            Empleado empleado = bl.BuscarEmpleadoPorDni(55555555);
            Assert.Equal("Jose Ramos", bl.BuscarEmpleadoPorCodigo(empleado.Id).NombreCompleto);

            empleado.NombreCompleto = "Jose Ramos Vega";
            bl.Guardar(empleado);
            // Single would fail had the save added a second employee, so this also checks that
            // saving with an existing Id updates.
            Assert.Equal(empleado.Id, bl.BuscarEmpleadoPorNombre("Vega").Single().Id);
            Assert.Equal("Rosa Diaz", bl.BuscarEmpleadoPorDni(12345678).NombreCompleto);
        }

        [Fact]
        public void ProveedorSeGuardaBuscaCambiaYBorra()
        {
            var bl = new ProveedorBL();
            bl.Guardar(new Proveedor { Ruc = "20111111111", RazonSocial = "Textiles SAC", Direccion = "Lima" });
            Proveedor proveedor = bl.BuscarProveedorPorNombre("Textiles").Single();

            proveedor.Direccion = "Callao";
            bl.Guardar(proveedor);
            Assert.Equal("Callao", bl.BuscarProveedorPorCodigo(proveedor.Id).Direccion);

            bl.DeleteProveedor(proveedor.Id);
            Assert.Empty(bl.BuscarProveedorPorNombre("Textiles"));
        }

        [Fact]
        public void ProductoSeGuardaBuscaCambiaYBorra()
        {
            var bl = new ProductoBL();
            // Saved at 1.5, then saved again with its Id so the price becomes 1.75.
            Producto producto = NuevoProducto("Lapicero azul", 1.5m);
            producto.Precio = 1.75m;
            bl.Guardar(producto);
            Assert.Equal(1.75m, bl.BuscarProductoPorCodigo(producto.Id).Precio);

            bl.DeleteProducto(producto.Id);
            Assert.Null(bl.BuscarProductoPorCodigo(producto.Id));
        }

        [Fact]
        public void PedidoSeGuardaConSusLineas()
        {
            new ProveedorBL().Guardar(new Proveedor { Ruc = "20999999991", RazonSocial = "Molinos SAC", Direccion = "Lima" });
            var pedido = new Pedido { Fecha = DateTime.Now, IdEmpleado = 1, IdProveedor = new ProveedorBL().BuscarProveedorPorNombre("Molinos").Single().Id, Activo = true };
            foreach (Producto producto in new[] { NuevoProducto("Arroz", 4.5m), NuevoProducto("Azucar", 3.2m) })
                pedido.Detalle.Add(new DetallePedido { IdProducto = producto.Id, ProductoA = producto, Cantidad = 2, Precio = producto.Precio, Activo = true });
            // Two lines of 2 units: 2 × 4.5 + 2 × 3.2 = 9 + 6.4 = 15.4, the total asserted after
            // reading back.
            pedido.Total = pedido.Detalle.Sum(d => d.Monto);
            var bl = new PedidoBL();
            bl.Guardar(pedido);

            // The search result is used only for its Id; the full order, lines included, is read
            // through BuscarPorID.
            Pedido leido = bl.BuscarPorID(bl.BuscarPorProveedor("molinos").Single().Id);
            Assert.Equal(15.4m, leido.Total);
            Assert.Equal("Maria Lopez", leido.EmpleadoA.NombreCompleto);
            Assert.Equal("20999999991", leido.ProveedorA.Ruc);
            // The comparison is by sequence, so lines must come back in the order they were added.
            Assert.Equal(new[] { "Arroz", "Azucar" }, leido.Detalle.Select(d => d.ProductoA.Descripcion));

            // The delete uses only the line's IdPedido and IdProducto, both filled in by the read.
            new DetallePedidoDAL().DeleteDetallePedido(leido.Detalle[0]);
            Assert.Equal("Azucar", bl.BuscarPorID(leido.Id).Detalle.Single().ProductoA.Descripcion);
        }

        [Fact]
        public void VentaSeGuardaConSusLineas()
        {
            new ClienteBL().Guardar(new Cliente { NombresComp = "Bodega Luz", DniRuc = "20555555551", Direccion = "Ica", Email = "luz@mail.pe", Telefono = "555", TipoCliente = "Juridico" });
            var venta = new Venta { Fecha = DateTime.Now, IdEmpleado = 3, IdCliente = new ClienteBL().BuscarClientePorNombre("Bodega Luz").Single().Id, Activo = true };
            foreach (Producto producto in new[] { NuevoProducto("Aceite", 8m), NuevoProducto("Fideos", 2.5m) })
                venta.Detalle.Add(new DetalleVenta { IdProducto = producto.Id, ProductoA = producto, Cantidad = 3, Precio = producto.Precio, Activo = true });
            // Two lines of 3 units: 3 × 8 + 3 × 2.5 = 24 + 7.5 = 31.5.
            venta.Total = venta.Detalle.Sum(d => d.Monto);
            var bl = new VentaBL();
            bl.Guardar(venta);

            Venta leida = bl.BuscarPorID(bl.BuscarPorCliente("luz").Single().Id);
            Assert.Equal(31.5m, leida.Total);
            Assert.Equal("Lucia Perez", leida.EmpleadoA.NombreCompleto);
            Assert.Equal("Bodega Luz", leida.ClienteA.NombresComp);
            Assert.Equal(new[] { "Aceite", "Fideos" }, leida.Detalle.Select(d => d.ProductoA.Descripcion));

            // Removes the second line, so only the first product should remain.
            new DetalleVentaDAL().DeleteDetalleVenta(leida.Detalle[1]);
            Assert.Equal("Aceite", bl.BuscarPorID(leida.Id).Detalle.Single().ProductoA.Descripcion);
        }

        /// <summary>
        /// Saves a product and searches it back by description to learn the Id the database gave
        /// it; Single needs the description to be unique.
        /// </summary>
        private static Producto NuevoProducto(string descripcion, decimal precio)
        {
            new ProductoBL().Guardar(new Producto { Descripcion = descripcion, Precio = precio });
            return new ProductoBL().BuscarProductoPorNombre(descripcion).Single();
        }
    }
}
