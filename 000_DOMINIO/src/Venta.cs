/*
 * A sale header with its lines, employee and customer; Detalle begins empty rather than null, and
 * nothing here derives Total from the lines.
 */
using System;
using System.Collections.Generic;

namespace DOMINIO
{
    public class Venta
    {
        public int Id { get; set; }
        public DateTime Fecha { get; set; }
        public decimal Total { get; set; }
        public int IdEmpleado { get; set; }
        public int IdCliente { get; set; }
        public bool Activo { get; set; }
        public List<DetalleVenta> Detalle { get; set; } = new List<DetalleVenta>();
        public Empleado EmpleadoA { get; set; }
        public Cliente ClienteA { get; set; }
    }
}
