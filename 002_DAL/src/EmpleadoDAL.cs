/*
 * Saves and looks up employees through stored procedures, each method on a connection it creates
 * from ConexionSQL and closes before returning. The cnn field is overwritten at the start of every
 * method, so it carries nothing between calls. The lookups share SelectFactory, which maps rows by
 * position; only Guardar rewraps a SqlException, so lookup errors arrive unchanged. The code
 * lookup throws when nothing matches, while the Dni lookup returns null.
 */
using DAL.ConexionBD;
using DOMINIO;
using System;
using System.Data.SqlClient;
using System.Collections.Generic;

namespace DAL
{
    public class EmpleadoDAL
    {
        SqlConnection cnn;

        public void Guardar(Empleado empleado)
        {
            cnn = ConexionSQL.getInstancia().getConexion();

            SqlCommand cmd = new SqlCommand("PA_registrarEmpleado", cnn);
            cmd.CommandType = System.Data.CommandType.StoredProcedure;

            // A new Empleado carries the default Id 0; the tests change an existing employee by
            // saving it with its own Id.
            cmd.Parameters.AddWithValue("@Id", empleado.Id);
            cmd.Parameters.AddWithValue("@NombreCompleto", empleado.NombreCompleto);
            cmd.Parameters.AddWithValue("@Dni", empleado.Dni);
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
        public Empleado BuscarEmpleadoPorCodigo(int codigo)
        {
            cnn = ConexionSQL.getInstancia().getConexion();

            SqlCommand cmd = new SqlCommand("PA_BuscarEmpleado", cnn);
            cmd.CommandType = System.Data.CommandType.StoredProcedure;

            // Code and name lookups share PA_BuscarEmpleado: this one fixes @nombre to "#" and
            // puts the search in @Id, while the name lookup sends Id 0.
            cmd.Parameters.AddWithValue("@nombre", "#");
            cmd.Parameters.AddWithValue("@Id", codigo);

            // Indexing an empty result throws ArgumentOutOfRangeException, so an unknown code
            // fails instead of returning null.
            return SelectFactory(cnn, cmd)[0];
        }
        public List<Empleado> BuscarEmpleadoPorNombre(string nombre)
        {
            cnn = ConexionSQL.getInstancia().getConexion();

            SqlCommand cmd = new SqlCommand("PA_BuscarEmpleado", cnn);
            cmd.CommandType = System.Data.CommandType.StoredProcedure;

            cmd.Parameters.AddWithValue("@nombre", nombre);
            cmd.Parameters.AddWithValue("@Id", 0);

            return SelectFactory(cnn, cmd);
        }
        public Empleado BuscarEmpleadoPorDni(int dni)
        {
            cnn = ConexionSQL.getInstancia().getConexion();

            SqlCommand cmd = new SqlCommand("PA_BuscarEmpleadoporDni", cnn);
            cmd.CommandType = System.Data.CommandType.StoredProcedure;

            // The Dni is sent as an int, although Empleado.Dni is read back as a string.
            cmd.Parameters.AddWithValue("@Dni", dni);

            List<Empleado> lista = SelectFactory(cnn, cmd);
            return lista.Count > 0 ? lista[0] : null;
        }
        /// <summary>
        /// Maps columns by position: Id, NombreCompleto, Dni.
        /// </summary>
        private static List<Empleado> SelectFactory(SqlConnection cnx, SqlCommand cmd)
        {
            List<Empleado> lista = new List<Empleado>();
            // Open is outside the try, so a failed Open skips the finally; once open, the
            // connection is closed even if reading throws.
            cnx.Open();
            try
            {
                SqlDataReader lector = cmd.ExecuteReader();
                while (lector.Read())
                {
                    Empleado empleado = new Empleado();
                    empleado.Id = lector.GetInt32(0);
                    empleado.NombreCompleto = lector.GetString(1);
                    empleado.Dni = lector.GetString(2);
                    lista.Add(empleado);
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
