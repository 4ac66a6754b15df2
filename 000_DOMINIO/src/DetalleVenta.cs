/*
 * One sale line; Monto is never stored and is computed on each read as Cantidad times Precio, e.g.
 * 3 × 2.5 = 7.5.
 */
namespace DOMINIO
{
    public class DetalleVenta
    {
        public int IdVenta { get; set; }
        public int IdProducto { get; set; }
        public Producto ProductoA { get; set; }
        public decimal Cantidad { get; set; }
        public decimal Precio { get; set; }
        public bool Activo { get; set; }
        public decimal Monto { get { return Cantidad * Precio; } }
    }
}
