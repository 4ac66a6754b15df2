using System;
using System.Web;
using System.Web.SessionState;

namespace Presentacion
{
    public partial class Global : System.Web.HttpApplication
    {
        void Application_Start(object sender, EventArgs e)
        {
            // EVENTO QUE SE DISPARA CUANDO SE INICIA LA APLICACION
        }

        void Application_End(object sender, EventArgs e)
        {
            // EVENTO QUE SE DISPARA CUANDO SE FINALIZA LA APLICACION
        }

        void Application_Error(object sender, EventArgs e)
        {
            // EVENTO QUE SE DISPARA CUANDO SE PRODUCE UN ERROR NO CONTROLADO EN NINGUNA COMPONENTE
        }

        void Session_Start(object sender, EventArgs e)
        {
            // EVENTO QUE SE DISPARA CUANDO SE INICIA UNA SESION DE USUARIO
        }

        void Session_End(object sender, EventArgs e)
        {
            // EVENTO QUE SE DISPARA CUANDO SE FINALIZA UNA SESION DE USUARIO
        }
    }
}
