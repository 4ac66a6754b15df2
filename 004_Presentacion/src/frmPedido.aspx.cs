/*
 * Builds and saves an order placed with a supplier. The user picks an employee, a supplier and
 * products from popup grids, adds product lines with quantities, and then saves or deactivates the
 * whole order. The order in progress lives in Session under pedido and every handler reads it back
 * from there, while the chosen product, employee and supplier ids live in view state. A first
 * request with acc=editar loads an existing order by IdPed, and acc=nuevo starts an empty one for
 * the current user's profile employee. Both saving buttons hand the session order to
 * PedidoBL.Guardar and return to the order list.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Web;
using System.Web.UI;
using System.Web.UI.WebControls;
using BL;
using DOMINIO;
using DAL;
using System.Data.Sql;
using System.Data.SqlClient;
using System.Data;
using System.Web.Security;
using System.Web.Profile;
using System.Web.Configuration;

namespace Presentacion
{
    public partial class frmPedido : System.Web.UI.Page
    {
        /// <summary>
        /// Set to 1 only while an editar request binds a loaded order, so PedidoDataBind fills the
        /// employee and supplier fields only then; each new page instance starts it at 0.
        /// </summary>
        private int band = 0;
        private ProductoBL prodBL;
        private EmpleadoBL empBL;
        private ProveedorBL provBL;
        private PedidoBL pedBL;
        private Pedido pedido;
        private DetallePedidoDAL detpedidoDAL;
        /// <summary>
        /// Shown when a handler finds no order in session, for example after the page was opened
        /// without acc.
        /// </summary>
        private const string SinPedido = "Abra un pedido o pulse Nuevo";
        // In the page's view state, so that each user's page keeps its own choices.
        public int idProducto { get { return (int)(ViewState["idProducto"] ?? 0); } set { ViewState["idProducto"] = value; } }
        /// <summary>
        /// Both default to 0 when view state lacks them, and 0 is what btnGuardar saves if no
        /// supplier or employee was chosen or loaded.
        /// </summary>
        public int idProveedor { get { return (int)(ViewState["idProveedor"] ?? 0); } set { ViewState["idProveedor"] = value; } }
        public int idEmpleado { get { return (int)(ViewState["idEmpleado"] ?? 0); } set { ViewState["idEmpleado"] = value; } }

        protected void Page_Load(object sender, EventArgs e)
        {
            // The business objects are rebuilt on every request, postbacks included, before any
            // event handler uses them.
            prodBL = new ProductoBL();
            provBL = new ProveedorBL();
            empBL = new EmpleadoBL();
            pedBL = new PedidoBL();
            detpedidoDAL = new DetallePedidoDAL();

            Object acc = Request.QueryString["acc"];
            Object IdPed = Request.QueryString["IdPed"];
            // Runs on every request, so the date box shows the current time unless PedidoDataBind
            // later replaces it with the order's date.
            txtFecha.Text = Convert.ToString(DateTime.Now);
            if (!Page.IsPostBack)
            {
                // Clearing any earlier order first means a plain visit with no acc leaves no order
                // in session, and the handlers then answer with SinPedido.
                Session.Remove("pedido");
                if (acc != null)
                {
                    if (acc.ToString() == "editar")
                    {
                        band = 1;
                        // IdPed must hold an integer here, because int.Parse throws if it is
                        // missing or not numeric.
                        pedido = pedBL.BuscarPorID(int.Parse(IdPed.ToString()));
                        PedidoDataBind(pedido);

                    }
                    if (acc.ToString() == "nuevo")
                    {
                        // Id 0 marks an order not yet stored; gvDetalle_RowCommand checks it to
                        // skip the database delete.
                        pedido = new Pedido { Id = 0, Fecha = System.DateTime.Now };
                        PedidoDataBind(pedido);
                        txtFecha.Text = Convert.ToString(DateTime.Now);
                        txtProductoCant.Focus();

                        ProfileBase propiedades = HttpContext.Current.Profile;
                        // The current user's profile must hold codEmpleado as an integer string,
                        // such as the codes Default.aspx writes.
                        idEmpleado = int.Parse(propiedades.GetPropertyValue("codEmpleado").ToString());
                        txtEmpleado.Text = propiedades.GetPropertyValue("Empleado").ToString();


                    }

                }


            }
        }
        private void PedidoDataBind(Pedido pedido)
        {
            // Storing the order here is what later handlers read through CargarPedido or
            // Session["pedido"].
            Session["pedido"] = pedido;
            txtId.Text = pedido.Id.ToString();
            // Replaces the full date and time set in Page_Load with the order's date only.
            txtFecha.Text = pedido.Fecha.ToShortDateString();

            if (band == 1)
            {
                txtEmpleado.Text = pedido.EmpleadoA.NombreCompleto;

                txtProveedorRuc.Text = pedido.ProveedorA.Ruc;
                txtProveedorNomb.Text = pedido.ProveedorA.RazonSocial;
                txtProveedorDirección.Text = pedido.ProveedorA.Direccion;

                idEmpleado = pedido.IdEmpleado;
                idProveedor = pedido.IdProveedor;
            }
            // The c format uses the current culture's currency symbol and decimals.
            lblTotal.Text = String.Format("{0:c}", pedido.Total);

            Total((pedido.Total).ToString());

            // Grid rows follow pedido.Detalle in list order, and gvDetalle_RowCommand relies on
            // that to map a row index to a detail line.
            gvDetalle.DataSource = pedido.Detalle;
            gvDetalle.DataBind();
        }
        private void Total(string total)
        {
            Label lblTotal = (Label)gvDetalle.TemplateControl.FindControl(this.UniqueID + "lblTotalGrid");

        }
        protected void gvProducto_SelectedIndexChanged(object sender, EventArgs e)
        {
            // SelectedValue is the row's data key, and keeping it in view state lets btnAgregar
            // use it on a later postback.
            idProducto = int.Parse(gvProducto.SelectedValue.ToString());
            lblMensaje.Text = "Codigo de Producto: " + idProducto + ".";

            Producto producto = prodBL.BuscarProductoPorCodigo(idProducto);
            ProductoDataBind(producto);
        }
        private void ProductoDataBind(Producto producto)
        {
            if (producto != null)
            {
                txtProductoId.Text = producto.Id.ToString();
                txtProductoDesc.Text = producto.Descripcion;
                txtProductoPrec.Text = producto.Precio.ToString();
                txtProductoCant.Text = "1";

                Session["producto"] = producto;

            }
            else
            {
                lblMensaje.Text = "El producto no encontrado";
            }
        }

        protected void gvEmpleado_SelectedIndexChanged(object sender, EventArgs e)
        {
            // The chosen employee id replaces the one taken from the profile or the loaded order,
            // and it is what btnGuardar stores.
            idEmpleado = int.Parse(gvEmpleado.SelectedValue.ToString());
            lblMensaje.Text = "Codigo de Empleado: " + idEmpleado + ".";

            Empleado emp = empBL.BuscarEmpleadoPorCodigo(idEmpleado);
            txtEmpleado.Text = emp.NombreCompleto;
        }

        protected void gvProveedor_SelectedIndexChanged(object sender, EventArgs e)
        {
            // The chosen supplier id is kept in view state for btnGuardar and btnDesactivar.
            idProveedor = int.Parse(gvProveedor.SelectedValue.ToString());
            lblMensaje.Text = "Codigo de Cliente: " + idProveedor + ".";

            Proveedor pro = provBL.BuscarProveedorPorCodigo(idProveedor);
            txtProveedorNomb.Text = pro.RazonSocial;
            txtProveedorRuc.Text = pro.Ruc;
            txtProveedorDirección.Text = pro.Direccion;
        }

        protected void btnAgregar_Click(object sender, EventArgs e)
        {
            // Only an empty quantity is rejected here; a non-numeric quantity or price makes
            // decimal.Parse throw below.
            if (txtProductoCant.Text != "")
            {
                Producto producto = (Producto)Session["producto"];

                // The product is fetched again by the id in view state, so the session copy read
                // above is replaced by the current record.
                producto = prodBL.BuscarProductoPorCodigo(idProducto);
                if (producto == null) { lblMensaje.Text = "Ingrese un producto para agregarlo"; return; }

                DetallePedido det = new DetallePedido
                {
                    ProductoA = producto,
                    IdProducto = producto.Id,
                    Cantidad = decimal.Parse(txtProductoCant.Text),
                    Precio = decimal.Parse(txtProductoPrec.Text),
                    Activo = true

                };
                CargarPedido();
                if (pedido == null) { lblMensaje.Text = SinPedido; return; }
                // The match ignores Activo, so a line switched off through
                // gvDetalle_SelectedIndexChanged still blocks adding the same product again.
                var prod = pedido.Detalle.Where(det_ => det_.ProductoA.Id == producto.Id);

                if (prod.SingleOrDefault() == null)
                {
                    pedido.Detalle.Add(det);
                    // Total is the sum of every line's Monto; for example, lines with Monto 20 and
                    // 15 give 35.
                    pedido.Total = pedido.Detalle.Sum(dp => dp.Monto);
                    gvDetalle.DataSource = pedido.Detalle;
                    gvDetalle.DataBind();

                    lblTotal.Text = pedido.Total.ToString();
                    Session["pedido"] = pedido;

                    // After a successful add, the product fields and the session product are
                    // cleared for the next pick.
                    Session.Remove("producto");
                    txtProductoId.Text = string.Empty;
                    txtProductoDesc.Text = string.Empty;
                    txtProductoCant.Text = string.Empty;
                    txtProductoPrec.Text = string.Empty;
                    lblMensaje.Text = "";
                }
                else
                {
                    lblMensaje.Text = "El producto ya se encuentra en el pedido";
                }
            }
            else
                lblMensaje.Text = "Ingrese un producto para agregarlo";
        }

        /// <summary>
        /// Loads the session order into the pedido field, and callers must check it for null before
        /// they use it.
        /// </summary>
        private void CargarPedido()
        {
            pedido = (Pedido)Session["pedido"];
        }

        protected void btnGuardar_Click(object sender, EventArgs e)
        {
            Pedido pedido = (Pedido)Session["pedido"];
            if (pedido == null) { lblMensaje.Text = SinPedido; return; }

            // txtId holds 0 for a new order and the loaded id for an edited one; the date is reset
            // to now and the total recomputed before saving.
            pedido.Id = int.Parse(txtId.Text);
            pedido.Fecha = System.DateTime.Now;
            pedido.Total = pedido.Detalle.Sum(dv => dv.Monto);
            pedido.IdEmpleado =idEmpleado ;
            pedido.IdProveedor = idProveedor;
            pedido.Activo = true;

            pedBL.Guardar(pedido);

            Response.Redirect("frmGestionarPedido.aspx");
        }

        protected void btnBuscaProdId_Click(object sender, EventArgs e)
        {
            int codigo;
            // TryParse keeps a non-numeric code from throwing, and the message asks for a code
            // instead.
            if (int.TryParse(txtProductoId.Text, out codigo))
            {
                idProducto = codigo;

                Producto producto = prodBL.BuscarProductoPorCodigo(idProducto);
                ProductoDataBind(producto);
            }
            else
                lblMensaje.Text = "ingrese codigo del producto!!!";
        }

        /// <summary>
        /// Differs from btnGuardar_Click only in saving the order with Activo set to false.
        /// </summary>
        protected void btnDesactivar_Click(object sender, EventArgs e)
        {
            Pedido pedido = (Pedido)Session["pedido"];
            if (pedido == null) { lblMensaje.Text = SinPedido; return; }

            pedido.Id = int.Parse(txtId.Text);
            pedido.Fecha = System.DateTime.Now;
            pedido.Total = pedido.Detalle.Sum(dv => dv.Monto);
            pedido.IdEmpleado = idEmpleado;
            pedido.IdProveedor = idProveedor;
            pedido.Activo = false;


            pedBL.Guardar(pedido);

            Response.Redirect("frmGestionarPedido.aspx");
        }

        protected void gvDetalle_SelectedIndexChanged(object sender, EventArgs e)
        {
            CargarPedido();
            if (pedido == null) { lblMensaje.Text = SinPedido; return; }
            // Every line for the selected product is zeroed and made inactive but stays in the
            // list, so a later save still passes it to Guardar.
            foreach (DetallePedido det in pedido.Detalle)
            {
                if (det.IdProducto == int.Parse(gvDetalle.SelectedValue.ToString()))
                {
                    det.Cantidad = 0;
                    det.Activo = false;
                }
            }

            pedido.Total = pedido.Detalle.Sum(dp => dp.Monto);

            gvDetalle.DataSource = pedido.Detalle;
            gvDetalle.DataBind();

            lblTotal.Text = pedido.Total.ToString();
            Session["pedido"] = pedido;
            Session.Remove("producto");
        }

        /// <summary>
        /// Redirecting with acc=nuevo makes a first, non-postback load, which clears the session
        /// order and starts an empty one.
        /// </summary>
        protected void Button1_Click(object sender, EventArgs e)
        {
            Response.Redirect("frmPedido.aspx?acc=nuevo");
        }

        protected void gvDetalle_RowCommand(object sender, GridViewCommandEventArgs e)
        {
            // Checked before parsing the index, so a missing session order gives the SinPedido
            // message for either command.
            if (Session["pedido"] == null) { lblMensaje.Text = SinPedido; return; }
            // CommandArgument is read as a row index, which is also the position in pedido.Detalle
            // because the grid is bound to that list in order.
            int indice = int.Parse(e.CommandArgument.ToString());

            if (e.CommandName == "Quitar")
            {
                Pedido pedido = Session["pedido"] as Pedido;

                // The database delete must use the line before RemoveAt shifts the later lines
                // down one place; a new order with Id 0 only changes memory.
                if (pedido.Id > 0) // si el pedido ya existe en la BD
                {
                    // ELIMINAR EL DETALLE DE LA BASE DE DATOS
                    detpedidoDAL.DeleteDetallePedido(pedido.Detalle[indice]);
                }
                // ELIMINAR EL DETALLE DEL OBJETO EN MEMORIA
                pedido.Detalle.RemoveAt(indice);
                
                // RECALCULAR EL TOTAL Y ACTUALIZAR LA INTERFAZ
                pedido.Total = pedido.Detalle.Sum(dv => dv.Monto);

                // On a postback band is 0, so this rebinds id, date, total and grid but leaves the
                // employee and supplier fields as posted.
                PedidoDataBind(pedido);

                Session["pedido"] = pedido;
            }
            else if (e.CommandName == "Actualizar")
            {
                // The quantity comes from the gvCantPed box in the clicked row, and a non-numeric
                // entry makes decimal.Parse throw.
                Pedido pedido = Session["pedido"] as Pedido;

                // TOMAR EL NUEVO VALOR DEL CONTROL
                TextBox txtCantidad = (TextBox)gvDetalle.Rows[indice].FindControl("gvCantPed");
                
                // ACUTALIZAR ESE DATO EN EL OBJETO EN MEMORIA
                pedido.Detalle[indice].Cantidad = decimal.Parse(txtCantidad.Text);
                
                // RECALCULAR EL TOTAL Y ACTUALIZAR LA INTERFAZ
                pedido.Total = pedido.Detalle.Sum(dv => dv.Monto);
                
                PedidoDataBind(pedido);
                
                Session["pedido"] = pedido;
            }
        }
    }
}
