/*
 * Removes one sale line via PA_DeleteDetalleVenta; only IdVenta and IdProducto are read from the
 * argument, and the connection is created per call and closed in finally.
 */
using DAL.ConexionBD;
using DOMINIO;
using System;
using System.Data.SqlClient;

namespace DAL
{
    public class DetalleVentaDAL
    {
        SqlConnection cnn;

        /// <summary>
        /// Deletes the line keyed by its sale and product.
        /// </summary>
        public void DeleteDetalleVenta(DetalleVenta detalle)
        {
            cnn = ConexionSQL.getInstancia().getConexion();

            SqlCommand cmd = new SqlCommand("PA_DeleteDetalleVenta", cnn);
            cmd.CommandType = System.Data.CommandType.StoredProcedure;

            cmd.Parameters.AddWithValue("@IdVenta", detalle.IdVenta);
            cmd.Parameters.AddWithValue("@IdProducto", detalle.IdProducto);
            try
            {
                cnn.Open();
                cmd.ExecuteNonQuery();
            }
            catch (SqlException ex)
            {
                // A SqlException becomes a plain Exception with its message prefixed; the original
                // is not kept as inner exception.
                throw new Exception("Error SQL: " + ex.Message);
            }
            finally
            {
                cnn.Close();
            }
        }
    }
}
