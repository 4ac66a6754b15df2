/*
 * An employee's Id, full name and Dni as settable properties.
 */
namespace DOMINIO
{
    public class Empleado
    {
        public int Id { get; set; }
        public string NombreCompleto { get; set; }
        public string Dni { get; set; }
    }
}
