/*
 * Stores, deletes and looks up products through stored procedures, each call on a new connection
 * that is closed in a finally block. Writes turn a SqlException into a plain Exception carrying
 * its message, while reads map rows in SelectFactory and let errors through unchanged. The code
 * lookup returns a single product or null, the name lookup a list that may be empty.
 */
using DAL.ConexionBD;
using DOMINIO;
using System;
using System.Data.SqlClient;
using System.Collections.Generic;

namespace DAL
{
    public class ProductoDAL
    {
        SqlConnection cnn;

        public void Guardar(Producto producto)
        {
            cnn = ConexionSQL.getInstancia().getConexion();

            SqlCommand cmd = new SqlCommand("PA_registrarProducto", cnn);
            cmd.CommandType = System.Data.CommandType.StoredProcedure;

            // The tests save a new product with the default Id 0 and change an existing one by
            // saving it with its own Id, e.g. price 1.5 to 1.75.
            cmd.Parameters.AddWithValue("@Id", producto.Id);
            cmd.Parameters.AddWithValue("@Descripcion", producto.Descripcion);
            cmd.Parameters.AddWithValue("@Precio", producto.Precio);
            try
            {
                cnn.Open();
                cmd.ExecuteNonQuery();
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
        public void DeleteProducto(int codigo)
        {
            cnn = ConexionSQL.getInstancia().getConexion();

            SqlCommand cmd = new SqlCommand("PA_DeleteProducto", cnn);
            cmd.CommandType = System.Data.CommandType.StoredProcedure;

            // The code goes in a parameter typed Int and named @codigo, unlike the @Id that the
            // lookups send.
            SqlParameter parametro = new SqlParameter("@codigo", System.Data.SqlDbType.Int);
            parametro.Value = codigo;
            cmd.Parameters.Add(parametro);

            try
            {
                cnn.Open();
                // The affected-row count is ignored, so no error is raised here for a code that
                // matches no product.
                cmd.ExecuteNonQuery();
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
        /// <summary>
        /// Gives null when no product has the code, which the order and sale pages report.
        /// </summary>
        public Producto BuscarProductoPorCodigo(int codigo)
        {
            cnn = ConexionSQL.getInstancia().getConexion();

            SqlCommand cmd = new SqlCommand("PA_BuscarProducto", cnn);
            cmd.CommandType = System.Data.CommandType.StoredProcedure;

            // Shares PA_BuscarProducto with the name lookup, sending "#" as the name; the name
            // lookup sends Id 0 instead.
            cmd.Parameters.AddWithValue("@nombre", "#");
            cmd.Parameters.AddWithValue("@Id", codigo);

            List<Producto> lista = SelectFactory(cnn, cmd);
            return lista.Count > 0 ? lista[0] : null;
        }
        public List<Producto> BuscarProductoPorNombre(string nombre)
        {
            cnn = ConexionSQL.getInstancia().getConexion();

            SqlCommand cmd = new SqlCommand("PA_BuscarProducto", cnn);
            cmd.CommandType = System.Data.CommandType.StoredProcedure;

            cmd.Parameters.AddWithValue("@nombre", nombre);
            cmd.Parameters.AddWithValue("@Id", 0);

            return SelectFactory(cnn, cmd);
        }
        /// <summary>
        /// Maps columns by position: Id, Descripcion, Precio.
        /// </summary>
        private static List<Producto> SelectFactory(SqlConnection cnx, SqlCommand cmd)
        {
            List<Producto> lista = new List<Producto>();
            // Open sits before the try, so if it fails the finally Close is skipped; after that
            // the connection is closed even when a read throws.
            cnx.Open();
            try
            {
                SqlDataReader lector = cmd.ExecuteReader();
                while (lector.Read())
                {
                    Producto producto = new Producto();
                    producto.Id = lector.GetInt32(0);
                    producto.Descripcion = lector.GetString(1);
                    // GetString and GetDecimal throw on NULL, so each product row needs a
                    // description and a price.
                    producto.Precio = lector.GetDecimal(2);
                    lista.Add(producto);
                }
            }
            finally
            {
                cnx.Close();
            }
            return lista;
        }
    }
}
