/*
 * Supplier operations save, delete by code, and look up by code or name, each passed directly to a
 * ProveedorDAL owned by this instance without added checks.
 */
using System.Collections.Generic;

using DOMINIO;
using DAL;

namespace BL
{
    public class ProveedorBL
    {
        private ProveedorDAL provDAL;
        public ProveedorBL()
        {
            provDAL = new ProveedorDAL();
        }

        public void Guardar(Proveedor proveedor)
        {
            provDAL.Guardar(proveedor);
        }

        /// <summary>
        /// Deletion is keyed by the int code, the same key BuscarProveedorPorCodigo uses.
        /// </summary>
        public void DeleteProveedor(int codigo)
        {
            provDAL.DeleteProveedor(codigo);
        }

        public Proveedor BuscarProveedorPorCodigo(int codigo)
        {
            return provDAL.BuscarProveedorPorCodigo(codigo);
        }

        public List<Proveedor> BuscarProveedorPorNombre(string nombre)
        {
            return provDAL.BuscarProveedorPorNombre(nombre);
        }
    }
}
