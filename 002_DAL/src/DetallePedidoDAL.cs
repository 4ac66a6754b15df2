/*
 * Deletes one purchase-order line through PA_DeleteDetallePedido, using only the line's IdPedido
 * and IdProducto, so its other fields may hold anything. A new connection is made for the call and
 * closed in finally.
 */
using DAL.ConexionBD;
using DOMINIO;
using System;
using System.Data.SqlClient;

namespace DAL
{
    public class DetallePedidoDAL
    {
        SqlConnection cnn;

        /// <summary>
        /// Deletes the line keyed by its order and product.
        /// </summary>
        public void DeleteDetallePedido(DetallePedido detalle)
        {
            cnn = ConexionSQL.getInstancia().getConexion();

            SqlCommand cmd = new SqlCommand("PA_DeleteDetallePedido", cnn);
            cmd.CommandType = System.Data.CommandType.StoredProcedure;

            cmd.Parameters.AddWithValue("@IdPedido", detalle.IdPedido);
            cmd.Parameters.AddWithValue("@IdProducto", detalle.IdProducto);
            try
            {
                cnn.Open();
                cmd.ExecuteNonQuery();
            }
            catch (SqlException ex)
            {
                // The rewrapped Exception carries only the message, not the SqlException as its
                // inner exception.
                throw new Exception("Error SQL: " + ex.Message);
            }
            finally
            {
                cnn.Close();
            }
        }
    }
}
