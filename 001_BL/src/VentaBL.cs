/*
 * Sale operations delegate to a VentaDAL created in the constructor; saving, listing all sales,
 * and lookups by ID or client name return the DAL's results unchanged.
 */
using System.Collections.Generic;

using DOMINIO;
using DAL;

namespace BL
{
    public class VentaBL
    {
        private VentaDAL veDAL;
       
        public VentaBL()
        {
            veDAL = new VentaDAL();
        }

        public void Guardar(Venta venta)
        {
            veDAL.Guardar(venta);
        }

        public List<Venta> BuscarVentas()
        {
            return veDAL.BuscarVentas();
        }

        public Venta BuscarPorID(int Id)
        {
            return veDAL.BuscarPorID(Id);
        }

        /// <summary>
        /// Filters by client name rather than by client code.
        /// </summary>
        public List<Venta> BuscarPorCliente(string nombre)
        {
            return veDAL.BuscarPorCliente(nombre);
        }
    }
}
