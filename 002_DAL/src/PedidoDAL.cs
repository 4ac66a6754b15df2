/*
 * Saves purchase orders with their lines and reads them back through stored procedures. Guardar
 * sends the header, takes the Id the procedure returns, stamps it on every line and inserts the
 * lines over the same open connection. Searches go through SelectFactory, which maps header rows
 * and then fills each order's employee and supplier with separate EmpleadoDAL and ProveedorDAL
 * lookups; BuscarPorID adds the lines in a second query. Every method builds its own connection
 * and closes it before returning.
 */
using DAL.ConexionBD;
using DOMINIO;
using System;
using System.Data.SqlClient;
using System.Collections.Generic;

namespace DAL
{
    public class PedidoDAL
    {
        SqlConnection cnn;

        /// <summary>
        /// Saves the header, which gives back the order's Id (new or existing), then each line.
        /// </summary>
        public void Guardar(Pedido pedido)
        {
            cnn = ConexionSQL.getInstancia().getConexion();

            SqlCommand cmd = new SqlCommand("PA_registrarPedido", cnn);
            cmd.CommandType = System.Data.CommandType.StoredProcedure;

            cmd.Parameters.AddWithValue("@Id", pedido.Id);
            cmd.Parameters.AddWithValue("@Fecha", pedido.Fecha);
            cmd.Parameters.AddWithValue("@Total", pedido.Total);
            cmd.Parameters.AddWithValue("@IdEmpleado", pedido.IdEmpleado);
            cmd.Parameters.AddWithValue("@IdProveedor", pedido.IdProveedor);
            cmd.Parameters.AddWithValue("@Activo", pedido.Activo);
            try
            {
                cnn.Open();
                // The cast needs the procedure's first result column to be an int; a null or
                // non-int result throws outside the SqlException catch, so it reaches the caller
                // unwrapped.
                pedido.Id = (int)cmd.ExecuteScalar();
                foreach (DetallePedido det in pedido.Detalle)
                {
                    // The caller's order and lines keep the saved Id after this method returns.
                    det.IdPedido = pedido.Id;
                    // Each line gets a new command on the still-open connection with no
                    // transaction, so if one line fails the header and earlier lines stay saved.
                    cmd = new SqlCommand("PA_registrarDetallePedido", cnn);
                    cmd.CommandType = System.Data.CommandType.StoredProcedure;

                    cmd.Parameters.AddWithValue("@IdPedido", det.IdPedido);
                    cmd.Parameters.AddWithValue("@IdProducto", det.IdProducto);
                    cmd.Parameters.AddWithValue("@Cantidad", det.Cantidad);
                    cmd.Parameters.AddWithValue("@Precio", det.Precio);
                    cmd.Parameters.AddWithValue("@Activo", det.Activo);
                    cmd.ExecuteNonQuery();
                }
            }
            catch (SqlException ex)
            {
                throw new Exception("Error SQL: " + ex.Message);
            }
            finally
            {
                cnn.Close();
            }
        }
        public List<Pedido> BuscarPedidos()
        {
            cnn = ConexionSQL.getInstancia().getConexion();

            SqlCommand cmd = new SqlCommand("PA_BuscarPedidos", cnn);
            cmd.CommandType = System.Data.CommandType.StoredProcedure;

            // Each order found costs two more lookups, one for its employee and one for its
            // supplier, each on its own connection.
            return SelectFactory(cnn, cmd);
        }
        /// <summary>
        /// The order with its lines, each with its product.
        /// </summary>
        public Pedido BuscarPorID(int Id)
        {
            cnn = ConexionSQL.getInstancia().getConexion();

            SqlCommand cmd = new SqlCommand("PA_BuscarPedidoPorID", cnn);
            cmd.CommandType = System.Data.CommandType.StoredProcedure;
            cmd.Parameters.AddWithValue("@Id", Id);

            // Throws ArgumentOutOfRangeException if no order has this Id; SelectFactory has
            // already closed cnn, which lets the same connection be opened again below.
            Pedido pedido = SelectFactory(cnn, cmd)[0];

            cmd = new SqlCommand("PA_BuscarDetallePorIdPedido", cnn);
            cmd.CommandType = System.Data.CommandType.StoredProcedure;
            cmd.Parameters.AddWithValue("@IdPedido", Id);

            cnn.Open();
            try
            {
                SqlDataReader lector = cmd.ExecuteReader();
                while (lector.Read())
                {
                    DetallePedido det = new DetallePedido();
                    det.IdPedido = lector.GetInt32(0);
                    det.IdProducto = lector.GetInt32(1);
                    det.Cantidad = lector.GetDecimal(2);
                    det.Precio = lector.GetDecimal(3);
                    det.Activo = lector.GetBoolean(4);
                    // Columns 5 and 6 carry the product's description and price, so ProductoA is
                    // built from this row without a ProductoDAL call.
                    det.ProductoA = new Producto { Id = det.IdProducto, Descripcion = lector.GetString(5), Precio = lector.GetDecimal(6) };
                    // Lines go into the list from Pedido's initializer, so an order with no lines
                    // returns an empty Detalle, not null.
                    pedido.Detalle.Add(det);
                }
            }
            finally
            {
                cnn.Close();
            }
            return pedido;
        }
        public List<Pedido> BuscarPorProveedor(string nombre)
        {
            cnn = ConexionSQL.getInstancia().getConexion();

            SqlCommand cmd = new SqlCommand("PA_BuscarPedidoPorProveedor", cnn);
            cmd.CommandType = System.Data.CommandType.StoredProcedure;
            // The tests look orders up by a lowercase part of the supplier's name.
            cmd.Parameters.AddWithValue("@nombre", nombre);

            return SelectFactory(cnn, cmd);
        }
        /// <summary>
        /// Maps columns by position: Id, Fecha, Total, IdEmpleado, IdProveedor, Activo; then looks up
        /// each order's employee and supplier.
        /// </summary>
        private static List<Pedido> SelectFactory(SqlConnection cnx, SqlCommand cmd)
        {
            List<Pedido> lista = new List<Pedido>();
            cnx.Open();
            try
            {
                SqlDataReader lector = cmd.ExecuteReader();
                while (lector.Read())
                {
                    Pedido pedido = new Pedido();
                    pedido.Id = lector.GetInt32(0);
                    pedido.Fecha = lector.GetDateTime(1);
                    pedido.Total = lector.GetDecimal(2);
                    pedido.IdEmpleado = lector.GetInt32(3);
                    pedido.IdProveedor = lector.GetInt32(4);
                    pedido.Activo = lector.GetBoolean(5);
                    lista.Add(pedido);
                }
            }
            finally
            {
                cnx.Close();
            }
            // These lookups run after cnx is closed, so no two connections are open at once; an
            // order whose employee or supplier is missing makes that lookup index an empty list
            // and throw.
            foreach (Pedido pedido in lista)
            {
                pedido.EmpleadoA = new EmpleadoDAL().BuscarEmpleadoPorCodigo(pedido.IdEmpleado);
                pedido.ProveedorA = new ProveedorDAL().BuscarProveedorPorCodigo(pedido.IdProveedor);
            }
            return lista;
        }
    }
}
