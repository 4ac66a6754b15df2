/*
 * Saves, deletes and looks up customer records through SQL Server stored procedures, mapping
 * result rows into Cliente objects. Each public method takes a connection from the shared
 * ConexionSQL instance, stores it in cnn and builds a stored-procedure command. It then opens the
 * connection, runs the command and closes the connection in a finally block. Both search methods
 * call PA_BuscarCliente and read the rows through SelectFactory. Guardar and DeleteCliente rethrow
 * SqlException as a plain Exception with the message prefixed.
 */
using DAL.ConexionBD;
using DOMINIO;
using System;
using System.Data.SqlClient;
using System.Collections.Generic;
using System.Text;

namespace DAL
{
    public class ClienteDAL
    {
        /// <summary>
        /// Reassigned at the start of every public method, so it only refers to the connection of
        /// the call in progress.
        /// </summary>
        SqlConnection cnn;

        public void Guardar(Cliente cliente)
        {
            cnn = ConexionSQL.getInstancia().getConexion();

            SqlCommand cmd = new SqlCommand("PA_registrarCliente", cnn);
            cmd.CommandType = System.Data.CommandType.StoredProcedure;

            // Parameter names are matched by name against the procedure's declared parameters, and
            // AddWithValue infers each SQL type from the property's runtime type.
            cmd.Parameters.AddWithValue("@Id", cliente.Id);
            cmd.Parameters.AddWithValue("@NombresComp", cliente.NombresComp);
            cmd.Parameters.AddWithValue("@DniRuc", cliente.DniRuc);
            cmd.Parameters.AddWithValue("@Direccion", cliente.Direccion);
            cmd.Parameters.AddWithValue("@Email", cliente.Email);
            cmd.Parameters.AddWithValue("@Telefono", cliente.Telefono);
            cmd.Parameters.AddWithValue("@TipoCliente", cliente.TipoCliente);
            try
            {
                cnn.Open();
                cmd.ExecuteNonQuery();
            }
            catch (SqlException ex)
            {
                // The rethrown exception keeps only the message, not the original stack.
                throw new Exception("Error SQL: " + ex.Message);
            }
            finally
            {
                cnn.Close();
            }
        }
        public void DeleteCliente(int codigo)
        {
            cnn = ConexionSQL.getInstancia().getConexion();

            SqlCommand cmd = new SqlCommand("PA_DeleteCliente", cnn);
            cmd.CommandType = System.Data.CommandType.StoredProcedure;

            // Declared as Int explicitly rather than inferred from the value.
            SqlParameter parametro = new SqlParameter("@codigo", System.Data.SqlDbType.Int);
            parametro.Value = codigo;
            cmd.Parameters.Add(parametro);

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
        public Cliente BuscarClientePorCodigo(int codigo)
        {
            cnn = ConexionSQL.getInstancia().getConexion();

            SqlCommand cmd = new SqlCommand("PA_BuscarCliente", cnn);
            cmd.CommandType = System.Data.CommandType.StoredProcedure;

            // The code lookup sends the literal "#" as the name with the real Id, while the name
            // search sends Id 0.
            cmd.Parameters.AddWithValue("@nombre", "#");
            cmd.Parameters.AddWithValue("@Id", codigo);

            List<Cliente> lista = SelectFactory(cnn, cmd);

            // With no rows this index throws ArgumentOutOfRangeException; with several rows only
            // the first is returned.
            return lista[0];

        }
        public List<Cliente> BuscarClientePorNombre(string nombre)
        {
            cnn = ConexionSQL.getInstancia().getConexion();

            SqlCommand cmd = new SqlCommand("PA_BuscarCliente", cnn);
            cmd.CommandType = System.Data.CommandType.StoredProcedure;

            cmd.Parameters.AddWithValue("@nombre", nombre);
            cmd.Parameters.AddWithValue("@Id", 0);


            return SelectFactory(cnn, cmd);
        }
        private static List<Cliente> SelectFactory(SqlConnection cnx, SqlCommand cmd)
        {
            List<Cliente> lista = new List<Cliente>();
            // Opened before the try, so a failed Open leaves nothing for the finally block to
            // close.
            cnx.Open();
            try
            {
                SqlDataReader lector = cmd.ExecuteReader();
                while (lector.Read())
                {
                    Cliente cliente = new Cliente();
                    // Columns are read by position 0 to 6, so the procedure's result must keep
                    // this column order, and GetString throws on a NULL value.
                    cliente.Id = lector.GetInt32(0);
                    cliente.NombresComp = lector.GetString(1);
                    cliente.DniRuc = lector.GetString(2);
                    cliente.Direccion = lector.GetString(3);
                    cliente.Email = lector.GetString(4);
                    cliente.Telefono = lector.GetString(5);
                    cliente.TipoCliente = lector.GetString(6);
                    lista.Add(cliente);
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
