/*
 * A supplier's Id, Ruc, RazonSocial and address as settable properties.
 */
namespace DOMINIO
{
    public class Proveedor
    {
        public int Id { get; set; }
        public string Ruc { get; set; }
        public string RazonSocial { get; set; }
        public string Direccion { get; set; }
    }
}
