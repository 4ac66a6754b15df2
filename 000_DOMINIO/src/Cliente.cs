/*
 * Holds a customer's data as plain settable properties; nothing here checks or fills in any value.
 */
namespace DOMINIO
{
    public class Cliente
    {
        public int Id { get; set; }
        public string NombresComp { get; set; }
        public string DniRuc { get; set; }
        public string Direccion { get; set; }
        public string Email { get; set; }
        public string Telefono { get; set; }
        public string TipoCliente { get; set; }
    }
}
