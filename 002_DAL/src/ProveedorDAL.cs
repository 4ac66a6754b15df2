/*
 * Saves, deletes and looks up suppliers through stored procedures, each call on its own connection
 * from ConexionSQL, closed in finally. Guardar and DeleteProveedor turn a SqlException into a
 * plain Exception with the message prefixed; the lookups pass database errors through. PedidoDAL
 * uses the code lookup to fill each order's supplier.
 */
using DAL.ConexionBD;
using DOMINIO;
using System;
using System.Data.SqlClient;
using System.Collections.Generic;

namespace DAL
{
    public class ProveedorDAL
    {
        SqlConnection cnn;

        public void Guardar(Proveedor proveedor)
        {
            cnn = ConexionSQL.getInstancia().getConexion();

            SqlCommand cmd = new SqlCommand("PA_registrarProveedor", cnn);
            cmd.CommandType = System.Data.CommandType.StoredProcedure;

            // The tests add a supplier with the default Id 0 and change one by saving it again
            // with its own Id, e.g. a new Direccion.
            cmd.Parameters.AddWithValue("@Id", proveedor.Id);
            cmd.Parameters.AddWithValue("@Ruc", proveedor.Ruc);
            cmd.Parameters.AddWithValue("@RazonSocial", proveedor.RazonSocial);
            cmd.Parameters.AddWithValue("@Direccion", proveedor.Direccion);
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
        public void DeleteProveedor(int codigo)
        {
            cnn = ConexionSQL.getInstancia().getConexion();

            SqlCommand cmd = new SqlCommand("PA_DeleteProveedor", cnn);
            cmd.CommandType = System.Data.CommandType.StoredProcedure;

            // The code goes as a typed Int parameter @codigo, not through AddWithValue.
            SqlParameter parametro = new SqlParameter("@codigo", System.Data.SqlDbType.Int);
            parametro.Value = codigo;
            cmd.Parameters.Add(parametro);

            try
            {
                cnn.Open();
                // The affected-row count is not read, so a code that matches no supplier raises no
                // error here.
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
        public Proveedor BuscarProveedorPorCodigo(int codigo)
        {
            cnn = ConexionSQL.getInstancia().getConexion();

            SqlCommand cmd = new SqlCommand("PA_BuscarProveedor", cnn);
            cmd.CommandType = System.Data.CommandType.StoredProcedure;

            // Shares PA_BuscarProveedor with the name search: "#" fills @nombre here, while the
            // name search sends Id 0.
            cmd.Parameters.AddWithValue("@nombre", "#");
            cmd.Parameters.AddWithValue("@Id", codigo);

            // No match throws ArgumentOutOfRangeException from the [0] index; an order whose
            // supplier is gone therefore fails in PedidoDAL's SelectFactory.
            return SelectFactory(cnn, cmd)[0];
        }
        public List<Proveedor> BuscarProveedorPorNombre(string nombre)
        {
            cnn = ConexionSQL.getInstancia().getConexion();

            SqlCommand cmd = new SqlCommand("PA_BuscarProveedor", cnn);
            cmd.CommandType = System.Data.CommandType.StoredProcedure;

            cmd.Parameters.AddWithValue("@nombre", nombre);
            cmd.Parameters.AddWithValue("@Id", 0);

            return SelectFactory(cnn, cmd);
        }
        /// <summary>
        /// Maps columns by position: Id, Ruc, RazonSocial, Direccion.
        /// </summary>
        private static List<Proveedor> SelectFactory(SqlConnection cnx, SqlCommand cmd)
        {
            List<Proveedor> lista = new List<Proveedor>();
            // Opened before the try: a failed Open skips the Close, but once open the connection
            // is closed whatever the read does.
            cnx.Open();
            try
            {
                SqlDataReader lector = cmd.ExecuteReader();
                while (lector.Read())
                {
                    Proveedor proveedor = new Proveedor();
                    proveedor.Id = lector.GetInt32(0);
                    proveedor.Ruc = lector.GetString(1);
                    proveedor.RazonSocial = lector.GetString(2);
                    // GetString throws on NULL, so Ruc, RazonSocial and Direccion must all be
                    // present.
                    proveedor.Direccion = lector.GetString(3);
                    lista.Add(proveedor);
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
