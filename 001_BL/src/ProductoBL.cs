/*
 * Product operations forward to a ProductoDAL created when ProductoBL is constructed, so an
 * instance is usable right away with no further setup; results and any exceptions come straight
 * from the DAL.
 */
using System.Collections.Generic;

using DOMINIO;
using DAL;

namespace BL
{
    public class ProductoBL
    {
        private ProductoDAL prodDAL;
        public ProductoBL()
        {
            prodDAL = new ProductoDAL();
        }

        public void Guardar(Producto producto)
        {
            prodDAL.Guardar(producto);
        }

        public Producto BuscarProductoPorCodigo(int codigo)
        {
            return prodDAL.BuscarProductoPorCodigo(codigo);
        }

        public List<Producto> BuscarProductoPorNombre(string nombre)
        {
            return prodDAL.BuscarProductoPorNombre(nombre);
        }
        public void DeleteProducto(int codigo)
        {
            prodDAL.DeleteProducto(codigo);
        }
    }
}
