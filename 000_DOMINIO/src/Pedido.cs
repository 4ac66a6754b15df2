/*
 * A purchase-order header with its lines, employee and supplier; Detalle starts as an empty list
 * rather than null, and Total is set by callers, not summed here.
 */
using System;
using System.Collections.Generic;

namespace DOMINIO
{
    public class Pedido
    {
        public int Id { get; set; }
        public DateTime Fecha { get; set; }
        public decimal Total { get; set; }
        public int IdEmpleado { get; set; }
        public int IdProveedor { get; set; }
        public bool Activo { get; set; }
        public List<DetallePedido> Detalle { get; set; } = new List<DetallePedido>();
        public Empleado EmpleadoA { get; set; }
        public Proveedor ProveedorA { get; set; }
    }
}
