/*
 * Employee operations pass straight through to an EmpleadoDAL created in the constructor; saving
 * and lookups by code, name or DNI return whatever the DAL returns, unchecked.
 */
using System.Collections.Generic;

using DOMINIO;
using DAL;

namespace BL
{
    public class EmpleadoBL
    {
        private EmpleadoDAL empDAL;

        public EmpleadoBL()
        {
            empDAL = new EmpleadoDAL();
        }

        public void Guardar(Empleado empleado)
        {
            empDAL.Guardar(empleado);
        }

        public Empleado BuscarEmpleadoPorCodigo(int codigo)
        {
            return empDAL.BuscarEmpleadoPorCodigo(codigo);
        }

        public List<Empleado> BuscarEmpleadoPorNombre(string nombre)
        {
            return empDAL.BuscarEmpleadoPorNombre(nombre);
        }
        /// <summary>
        /// Unlike the name search, which returns a list, this lookup returns a single Empleado.
        /// </summary>
        public Empleado BuscarEmpleadoPorDni(int dni)
        {
            return empDAL.BuscarEmpleadoPorDni(dni);
        }
    }
}
