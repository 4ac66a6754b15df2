/*
 * Order operations delegate to a PedidoDAL built for each PedidoBL instance; saving, listing all
 * orders, and lookups by ID or supplier name are forwarded unchanged.
 */
using System.Collections.Generic;

using DOMINIO;
using DAL;

namespace BL
{
    public class PedidoBL
    {
        private PedidoDAL peDAL;
       
        public PedidoBL()
        {
            peDAL = new PedidoDAL();
        }

        public void Guardar(Pedido pedido)
        {
            peDAL.Guardar(pedido);
        }

        public List<Pedido> BuscarPedidos()
        {
            return peDAL.BuscarPedidos();
        }

        public Pedido BuscarPorID(int Id)
        {
            return peDAL.BuscarPorID(Id);
        }

        /// <summary>
        /// Searches by supplier name, not by supplier code.
        /// </summary>
        public List<Pedido> BuscarPorProveedor(string nombre)
        {
            return peDAL.BuscarPorProveedor(nombre);
        }
    }
}
