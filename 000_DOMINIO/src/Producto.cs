/*
 * A product with its Id, description and unit price.
 */
namespace DOMINIO
{
    public class Producto
    {
        public int Id { get; set; }
        public string Descripcion { get; set; }
        public decimal Precio { get; set; }
    }
}
