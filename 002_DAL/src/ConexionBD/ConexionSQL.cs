using System.Configuration;
using System.Data.SqlClient;

namespace DAL.ConexionBD
{
    public class ConexionSQL
    {
        private static ConexionSQL instancia = new ConexionSQL();

        public static ConexionSQL getInstancia()
        {
            return instancia;
        }

        /// <summary>
        /// A new connection on the "Kardex" connection string of the running program's config file.
        /// </summary>
        public SqlConnection getConexion()
        {
            return new SqlConnection(ConfigurationManager.ConnectionStrings["Kardex"].ConnectionString);
        }
    }
}
