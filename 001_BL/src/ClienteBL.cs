/*
 * Business-layer facade for clients: each public method passes its argument unchanged to a
 * ClienteDAL instance and returns that call's result, adding no validation or logic of its own.
 */
using System.Collections.Generic;

using DOMINIO;
using DAL;

namespace BL
{
    public class ClienteBL
    {
        private ClienteDAL cliDAL;

        public ClienteBL()
        {
            cliDAL = new ClienteDAL();
        }

        public void Guardar(Cliente cliente)
        {
            cliDAL.Guardar(cliente);
        }

        public void DeleteCliente(int codigo)
        {
            cliDAL.DeleteCliente(codigo);
        }

        public Cliente BuscarClientePorCodigo(int codigo)
        {
            return cliDAL.BuscarClientePorCodigo(codigo);
           
        }

        /// <summary>
        /// Returns a list because a name may match several clients, unlike the single-result code
        /// lookup.
        /// </summary>
        public List<Cliente> BuscarClientePorNombre(string nombre)
        {
            return cliDAL.BuscarClientePorNombre(nombre);
        }

      
    }

}
