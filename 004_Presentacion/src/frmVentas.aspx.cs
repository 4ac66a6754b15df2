/*
 * Builds or edits one sale on a single page, keeping the sale in Session["venta"] between
 * postbacks. On the first request, Page_Load either loads an existing sale (acc=editar with
 * IdVent) or starts an empty one (acc=nuevo), then shows it through VentaDataBind. The popup grids
 * and the product id search store the chosen product, employee and client ids in session keys.
 * btnAgregar and the detail grid handlers change the session sale's lines and recompute Total as
 * the sum of each line's Monto. Save and deactivate copy the session ids onto the sale, pass it to
 * VentaBL.Guardar and return to the sale list.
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

namespace Presentacion
{
    public partial class frmVenta : System.Web.UI.Page
    {

        /// <summary>
        /// The business objects are created again in every Page_Load, since page fields do not
        /// survive between requests.
        /// </summary>
        private ProductoBL prodBL;
        private EmpleadoBL empBL;
        private ClienteBL cliBL;
        private VentaBL ventBL;
        /// <summary>
        /// Filled from Session["venta"] by CargarVenta in the handlers that need it; null means no
        /// sale is open.
        /// </summary>
        private Venta venta;
        private DetalleVenta detalle;
        private DetalleVentaDAL detventDAL;

        public static int idProducto, idCliente, idEmpleado, idVenta;
        /// <summary>
        /// Set to 1 only in the editar branch of the first request, so VentaDataBind fills the
        /// employee and client fields only then. Each postback gets a new page instance starting at
        /// 0.
        /// </summary>
        int band = 0;
        /// <summary>
        /// Shown whenever a handler finds no sale in session, for example when the page was opened
        /// without acc.
        /// </summary>
        const string SinVenta = "Abra una venta o pulse Nuevo";

        protected void Page_Load(object sender, EventArgs e)
        {

            prodBL = new ProductoBL();
            cliBL = new ClienteBL();
            empBL = new EmpleadoBL();
            ventBL = new VentaBL();
            detventDAL = new DetalleVentaDAL(); 
            
            //obtener parámetros del queryString
            object acc =  Request.QueryString["acc"];
            object idVent = Request.QueryString["IdVent"];
            // Shows the current time on every request; VentaDataBind may then replace it with the
            // sale's short date.
            txtFecha.Text = Convert.ToString(DateTime.Now);
            if (!this.Page.IsPostBack)
            {
                // Dropping the stored sale on each first visit keeps a sale from an earlier visit
                // out of the handlers. Without acc the session stays empty and the handlers show
                // SinVenta.
                Session.Remove("venta");
                if (acc != null)
                {
                    if (acc.ToString() == "editar")
                    {
                        band = 1;
                        // IdVent must be present and numeric here, otherwise this line throws.
                        venta = ventBL.BuscarPorID(int.Parse(idVent.ToString()));
                        VentaDataBind(venta);
                    }
                    if (acc.ToString() == "nuevo")
                    {
                        // Id 0 marks a sale not yet stored. btnGuardar reads it back from txtId.
                        venta = new Venta() { Id = 0, Fecha = System.DateTime.Now };
                        VentaDataBind(venta);
                        txtFecha.Text = Convert.ToString(DateTime.Now);

                        txtProductoCant.Focus();
                        System.Web.Profile.ProfileBase profile = HttpContext.Current.Profile;
                        // The employee comes from the profile values written when the user was
                        // created. A missing or empty codEmpleado makes this line throw.
                        Session["idEmpleado"] = int.Parse(profile.GetPropertyValue("codEmpleado").ToString());
                        txtEmpleado.Text = profile.GetPropertyValue("Empleado").ToString();
                        btnDesactivar.Visible = false ;
                    }
                }

            }
        }

        /// <summary>
        /// Stores the sale in session and writes its id, date, total and lines to the controls. The
        /// grid is bound straight to venta.Detalle, so grid row i is Detalle[i], which
        /// gvDetalle_RowCommand relies on.
        /// </summary>
        private void VentaDataBind(Venta venta)
        {
            Session["venta"] = venta;
            txtId.Text = venta.Id.ToString();
            txtFecha.Text =venta.Fecha.ToShortDateString();

            if (band == 1)
            {
                txtEmpleado.Text =venta.EmpleadoA.NombreCompleto;
                txtClienteRuc.Text = venta.ClienteA.DniRuc;
                txtClienteNomb.Text = venta.ClienteA.NombresComp;
                txtClienteDirección.Text = venta.ClienteA.Direccion;
                // Seeding the session ids from the stored sale lets a save without new picks keep
                // the same employee and client.
                Session["idEmpleado"] = venta.IdEmpleado;
                Session["idCliente"] = venta.IdCliente;
            }

            // {0:c} uses the current culture's currency format, while the other handlers write
            // Total with plain ToString.
            lblTotal.Text = string.Format("{0:c}", venta.Total);
            Total(venta.Total.ToString());

            gvDetalle.DataSource = venta.Detalle;
            gvDetalle.DataBind();
        }

        private void Total(string total)
        {
            Label lblTotalGrid = gvDetalle.TemplateControl.FindControl(this.UniqueID + "lblTotalGrid") as Label;
          
        }

        protected void gvProducto_SelectedIndexChanged(object sender, EventArgs e)
        {
            // SelectedValue is the selected row's data key.
            int idProducto = int.Parse(gvProducto.SelectedValue.ToString());
            // btnAgregar fetches the product again by this id.
            Session["idProducto"] = idProducto;
             lblMensaje.Text = "Codigo de Producto: " + idProducto + ".";

             Producto prod = prodBL.BuscarProductoPorCodigo(idProducto);
             ProductoDataBind(prod);
           
        }

        private void ProductoDataBind(Producto producto)
        {
            // A null product only sets a message and leaves the product textboxes as they were.
            if (producto != null)
            {
                txtProductoId.Text = producto.Id.ToString();
                txtProductoDesc.Text = producto.Descripcion;
                txtProductoPrec.Text = producto.Precio.ToString();
                // Quantity defaults to 1 so Agregar can run straight away.
                txtProductoCant.Text = "1";
                Session["producto"] = producto;
              
            }else
            {
                lblMensaje.Text = "El producto no encontrado";
            }
        }

        protected void gvEmpleado_SelectedIndexChanged(object sender, EventArgs e)
        {
            int idEmpleado = int.Parse(gvEmpleado.SelectedValue.ToString());
            // btnGuardar copies this session value to venta.IdEmpleado; the textbox is only for
            // display.
            Session["idEmpleado"] = idEmpleado;
            lblMensaje.Text = "Codigo de Empleado: " + idEmpleado + ".";

            Empleado emp = empBL.BuscarEmpleadoPorCodigo(idEmpleado);
            txtEmpleado.Text = emp.NombreCompleto;
        }

        protected void gvCliente_SelectedIndexChanged(object sender, EventArgs e)
        {
            int idCliente = int.Parse(gvCliente.SelectedValue.ToString());
            // btnGuardar copies this session value to venta.IdCliente; the textboxes only show the
            // client.
            Session["idCliente"] = idCliente;
            lblMensaje.Text = "Codigo de Cliente: " + idCliente + ".";

            Cliente cli = cliBL.BuscarClientePorCodigo(idCliente);
            txtClienteNomb.Text = cli.NombresComp;
            txtClienteRuc.Text = cli.DniRuc;
            txtClienteDirección.Text = cli.Direccion;
        }

        protected void btnAgregar_Click(object sender, EventArgs e)
        {
            // An empty quantity box counts as no product chosen.
            if (txtProductoCant.Text != "")
            {
                CargarVenta();
                if (venta == null) { lblMensaje.Text = SinVenta; return; }
                Producto producto = (Producto)Session["producto"];
                // The product is looked up again by the id in Session["idProducto"], with
                // SessionId giving 0 when none was chosen. A null result stops with a message.
                producto = prodBL.BuscarProductoPorCodigo(SessionId("idProducto"));
                if (producto == null) { lblMensaje.Text = "Ingrese un producto para agregarlo"; return; }

                // decimal.Parse throws if the quantity or price text is not a number in the
                // current culture.
                detalle = new DetalleVenta()
                {
                    ProductoA = producto,
                    IdProducto = producto.Id,
                    Cantidad = decimal.Parse(txtProductoCant.Text),
                    Precio = decimal.Parse(txtProductoPrec.Text),
                    Activo = true
                };

                // A product already in the sale, including a line marked inactive by
                // gvDetalle_SelectedIndexChanged, is refused rather than added twice.
                var result = from det in venta.Detalle where det.ProductoA.Id == producto.Id select det;

                if (result.SingleOrDefault() == null)
                {
                    venta.Detalle.Add(detalle);
                    // Example: lines with Monto 20 and 7.5 give a Total of 27.5.
                    venta.Total = venta.Detalle.Sum(dp => dp.Monto);
                    gvDetalle.DataSource = venta.Detalle;
                    gvDetalle.DataBind();
                    lblTotal.Text = venta.Total.ToString();
                    // The changed sale is written back to session, and the product form is emptied
                    // for the next pick.
                    Session["venta"] = venta;
                    Session.Remove("producto");
                   
                    txtProductoId.Text = string.Empty;
                    txtProductoDesc.Text = string.Empty;
                    txtProductoCant.Text = string.Empty;
                    txtProductoPrec.Text = string.Empty;
               
                }
                else
                {
                    lblMensaje.Text = "El producto ya se encuentra en la venta";
                }
            }else
                lblMensaje.Text="Ingrese un producto para agregarlo";
        }

        /// <summary>
        /// Loads the session sale into the venta field; it stays null if no sale was opened on this
        /// visit.
        /// </summary>
        private void CargarVenta()
        {
            venta = (Venta)Session["venta"];
        }

        /// <summary>
        /// Returns the value stored under key as an int, or 0 when the key is absent. The unboxing
        /// cast throws if the stored value is not an int.
        /// </summary>
        private int SessionId(string key)
        {
            object valor = Session[key];
            return valor == null ? 0 : (int)valor;
        }

        /// <summary>
        /// Completes the session sale from the form and the session ids, then hands it to
        /// VentaBL.Guardar.
        /// </summary>
        protected void btnGuardar_Click(object sender, EventArgs e)
        {
            Venta venta = (Venta)Session["venta"];
            if (venta == null) { lblMensaje.Text = SinVenta; return; }

            // txtId holds the id written by VentaDataBind, 0 for a new sale.
            venta.Id = int.Parse(txtId.Text);
            // The date is reset to the moment of saving, whatever date the sale was loaded with.
            venta.Fecha = DateTime.Now;
            // Total is recomputed from the lines rather than taken from earlier handlers.
            venta.Total = venta.Detalle.Sum(dv => dv.Monto);
            // An employee or client never chosen is saved with id 0.
            venta.IdEmpleado = SessionId("idEmpleado");
            venta.IdCliente = SessionId("idCliente");
            venta.Activo = true;

            ventBL.Guardar(venta);
          
            Response.Redirect("frmGestionarVenta.aspx");
        }


        protected void btnBuscaProdId_Click(object sender, EventArgs e)
        {
            int idProducto;
            if (int.TryParse(txtProductoId.Text, out idProducto))
            {
                Session["idProducto"] = idProducto;
                Producto producto = prodBL.BuscarProductoPorCodigo(idProducto);
                ProductoDataBind(producto);
            }
            else
                lblMensaje.Text = "ingrese codigo del producto!!!";
        }

        /// <summary>
        /// Same steps as btnGuardar, but the sale is saved with Activo false.
        /// </summary>
        protected void btnDesactivar_Click(object sender, EventArgs e)
        {
            Venta venta = (Venta)Session["venta"];
            if (venta == null) { lblMensaje.Text = SinVenta; return; }

            venta.Id = int.Parse(txtId.Text);
            venta.Fecha = DateTime.Now;
            venta.Total = venta.Detalle.Sum(dv => dv.Monto);
            venta.IdEmpleado = SessionId("idEmpleado");
            venta.IdCliente = SessionId("idCliente");
            venta.Activo = false;

            ventBL.Guardar(venta);

            Response.Redirect("frmGestionarVenta.aspx");
        }

        /// <summary>
        /// Lines whose IdProducto equals the selected data key get quantity 0 and Activo false.
        /// They stay in the list and in the grid, and the total is recomputed.
        /// </summary>
        protected void gvDetalle_SelectedIndexChanged(object sender, EventArgs e)
        {
            //hacer que desaparezca
            CargarVenta();
            if (venta == null) { lblMensaje.Text = SinVenta; return; }
            foreach(DetalleVenta d in venta.Detalle)
            {
                if (d.IdProducto == int.Parse(gvDetalle.SelectedValue.ToString()))
                {
                    d.Cantidad = 0;
                    d.Activo = false;
                    
                }
            }

            venta.Total = venta.Detalle.Sum(dp => dp.Monto);
            gvDetalle.DataSource = venta.Detalle;
            gvDetalle.DataBind();
            lblTotal.Text = venta.Total.ToString();
            Session["venta"] = venta;
            Session.Remove("producto");
        }

        protected void Button1_Click(object sender, EventArgs e)
        {
            // A redirect arrives as a new request, so Page_Load takes its first-visit path and
            // starts an empty sale.
            Response.Redirect("frmVenta.aspx?acc=nuevo");
        }

        protected void btnEmpleado_Click(object sender, EventArgs e)
        {
            
            
        }
        

        protected void gvDetalle_RowCommand(object sender, GridViewCommandEventArgs e)
        {
            if (Session["venta"] == null) { lblMensaje.Text = SinVenta; return; }
            // CommandArgument is read as the row index. For example, "2" addresses Detalle[2], the
            // third line, because the grid is bound to Detalle in order.
            int indice = int.Parse(e.CommandArgument.ToString());

            if (e.CommandName == "Quitar")
            {
                Venta venta = Session["venta"] as Venta;

                // A stored sale (Id above 0) has the line deleted through the DAL at once; for a
                // new sale the line exists only in session.
                if (venta.Id > 0)
                {
                    detventDAL.DeleteDetalleVenta(venta.Detalle[indice]);
                }

                venta.Detalle.RemoveAt(indice);
                venta.Total = venta.Detalle.Sum(dv => dv.Monto);

                VentaDataBind(venta);
                Session["venta"] = venta;
            }
            else if(e.CommandName == "Actualizar")
            {
                  Venta venta = Session["venta"] as Venta;

                 // The new quantity is read from that row's txtCantGv textbox, and decimal.Parse
                 // throws on non-numeric text.
                 TextBox txtCantidad = gvDetalle.Rows[indice].FindControl("txtCantGv") as TextBox;

                venta.Detalle[indice].Cantidad = decimal.Parse(txtCantidad.Text);
               
                venta.Total = venta.Detalle.Sum(dv => dv.Monto);                                
                
                // VentaDataBind rebinds the grid and total and stores the sale in session. band is
                // 0 on this postback, so the employee and client fields keep their posted text.
                VentaDataBind(venta);
                Session["venta"] = venta;
            }
                      
        }
    }
}
