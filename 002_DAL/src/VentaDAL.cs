/*
 * Persists sales with their lines and loads them back via stored procedures. Guardar stores the
 * header, takes the Id the procedure returns, copies it onto every line and inserts the lines over
 * the same open connection. Searches map header rows in SelectFactory, which afterwards fetches
 * each sale's employee and customer through EmpleadoDAL and ClienteDAL; BuscarPorID then adds the
 * lines in a second query on the same connection object. Each method creates its own connection
 * and closes it before returning.
 */
using DAL.ConexionBD;
using DOMINIO;
using System;
using System.Data.SqlClient;
using System.Collections.Generic;

namespace DAL
{
    public class VentaDAL
    {
        SqlConnection cnn;

        /// <summary>
        /// Saves the header, which gives back the sale's Id (new or existing), then each line.
        /// </summary>
        public void Guardar(Venta venta)
        {
            cnn = ConexionSQL.getInstancia().getConexion();

            SqlCommand cmd = new SqlCommand("PA_registrarVenta", cnn);
            cmd.CommandType = System.Data.CommandType.StoredProcedure;

            cmd.Parameters.AddWithValue("@Id", venta.Id);
            cmd.Parameters.AddWithValue("@Fecha", venta.Fecha);
            cmd.Parameters.AddWithValue("@Total", venta.Total);
            cmd.Parameters.AddWithValue("@IdEmpleado", venta.IdEmpleado);
            cmd.Parameters.AddWithValue("@IdCliente", venta.IdCliente);
            cmd.Parameters.AddWithValue("@Activo", venta.Activo);
            try
            {
                cnn.Open();
                // ExecuteScalar's first column is cast to int, so the procedure must return an
                // int; null or another type throws an exception that the SqlException catch does
                // not wrap.
                venta.Id = (int)cmd.ExecuteScalar();
                foreach (DetalleVenta det in venta.Detalle)
                {
                    // The Id is stamped on each line before its insert and stays on the caller's
                    // objects afterwards.
                    det.IdVenta = venta.Id;
                    // Lines are inserted one by one without a transaction, so a failure on the
                    // second line leaves the header and the first line in the database.
                    cmd = new SqlCommand("PA_registrarDetalleVenta", cnn);
                    cmd.CommandType = System.Data.CommandType.StoredProcedure;

                    cmd.Parameters.AddWithValue("@IdVenta", det.IdVenta);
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
        public List<Venta> BuscarVentas()
        {
            cnn = ConexionSQL.getInstancia().getConexion();

            SqlCommand cmd = new SqlCommand("PA_BuscarVentas", cnn);
            cmd.CommandType = System.Data.CommandType.StoredProcedure;

            // Besides this query, each sale found triggers one employee and one customer lookup.
            return SelectFactory(cnn, cmd);
        }
        /// <summary>
        /// The sale with its lines, each with its product.
        /// </summary>
        public Venta BuscarPorID(int Id)
        {
            cnn = ConexionSQL.getInstancia().getConexion();

            SqlCommand cmd = new SqlCommand("PA_BuscarVentaPorID", cnn);
            cmd.CommandType = System.Data.CommandType.StoredProcedure;
            cmd.Parameters.AddWithValue("@Id", Id);

            // An unknown Id throws ArgumentOutOfRangeException here, before the line query runs;
            // cnn is already closed, so it can be reopened below.
            Venta venta = SelectFactory(cnn, cmd)[0];

            cmd = new SqlCommand("PA_BuscarDetallePorIdVenta", cnn);
            cmd.CommandType = System.Data.CommandType.StoredProcedure;
            cmd.Parameters.AddWithValue("@IdVenta", Id);

            cnn.Open();
            try
            {
                SqlDataReader lector = cmd.ExecuteReader();
                while (lector.Read())
                {
                    DetalleVenta det = new DetalleVenta();
                    det.IdVenta = lector.GetInt32(0);
                    det.IdProducto = lector.GetInt32(1);
                    det.Cantidad = lector.GetDecimal(2);
                    det.Precio = lector.GetDecimal(3);
                    det.Activo = lector.GetBoolean(4);
                    // Product description and price come from columns 5 and 6 of the same row,
                    // with no separate product lookup.
                    det.ProductoA = new Producto { Id = det.IdProducto, Descripcion = lector.GetString(5), Precio = lector.GetDecimal(6) };
                    // Detalle starts as the empty list from Venta's initializer, so a sale without
                    // lines comes back with an empty Detalle.
                    venta.Detalle.Add(det);
                }
            }
            finally
            {
                cnn.Close();
            }
            return venta;
        }
        public List<Venta> BuscarPorCliente(string nombre)
        {
            cnn = ConexionSQL.getInstancia().getConexion();

            SqlCommand cmd = new SqlCommand("PA_BuscarVentaPorCliente", cnn);
            cmd.CommandType = System.Data.CommandType.StoredProcedure;
            cmd.Parameters.AddWithValue("@nombre", nombre);

            return SelectFactory(cnn, cmd);
        }
        /// <summary>
        /// Maps columns by position: Id, Fecha, Total, IdEmpleado, IdCliente, Activo; then looks up
        /// each sale's employee and customer.
        /// </summary>
        private static List<Venta> SelectFactory(SqlConnection cnx, SqlCommand cmd)
        {
            List<Venta> lista = new List<Venta>();
            cnx.Open();
            try
            {
                SqlDataReader lector = cmd.ExecuteReader();
                while (lector.Read())
                {
                    Venta venta = new Venta();
                    venta.Id = lector.GetInt32(0);
                    venta.Fecha = lector.GetDateTime(1);
                    venta.Total = lector.GetDecimal(2);
                    venta.IdEmpleado = lector.GetInt32(3);
                    venta.IdCliente = lector.GetInt32(4);
                    venta.Activo = lector.GetBoolean(5);
                    lista.Add(venta);
                }
            }
            finally
            {
                cnx.Close();
            }
            // Runs only after cnx is closed, so the per-sale lookups never need a second
            // connection at the same time; a missing employee makes BuscarEmpleadoPorCodigo throw.
            foreach (Venta venta in lista)
            {
                venta.EmpleadoA = new EmpleadoDAL().BuscarEmpleadoPorCodigo(venta.IdEmpleado);
                venta.ClienteA = new ClienteDAL().BuscarClientePorCodigo(venta.IdCliente);
            }
            return lista;
        }
    }
}
