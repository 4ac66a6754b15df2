using System;
using System.Collections.Generic;
using System.Linq;
using System.Net;
using System.Net.Http;
using System.Text.RegularExpressions;

namespace Presentacion.Tests
{
    // A browser for the site that kardex.sh test serves: keeps its cookies, follows redirects, and
    // posts the current page's form as a browser would.
    public class Navegador
    {
        const string Sitio = "http://127.0.0.1:8080/";
        public const string Clave = "clave123";
        readonly HttpClient http = new HttpClient(new HttpClientHandler { CookieContainer = new CookieContainer() });

        public string Url { get; private set; }
        public string Html { get; private set; }

        public string Get(string pagina)
        {
            return Leer(http.GetAsync(Sitio + pagina).Result);
        }

        // Each "campo=valor" sets the form field whose name is campo or ends in "$campo"; a button
        // named so is the one clicked. The other fields keep what the page holds.
        public string Post(params string[] campos)
        {
            var form = new Dictionary<string, string>();
            foreach (Match input in Regex.Matches(Html, "<input[^>]*>"))
            {
                string name = Atributo(input.Value, "name"), type = Atributo(input.Value, "type");
                if (name != null && type != "submit" && (type != "checkbox" || input.Value.Contains("checked")))
                    form[name] = WebUtility.HtmlDecode(Atributo(input.Value, "value") ?? "");
            }
            foreach (string campo in campos)
            {
                string clave = campo.Substring(0, campo.IndexOf('='));
                form[Nombre(clave)] = campo.Substring(clave.Length + 1);
            }
            var accion = new Uri(new Uri(Url), WebUtility.HtmlDecode(Regex.Match(Html, "<form[^>]* action=\"([^\"]*)\"").Groups[1].Value));
            return Leer(http.PostAsync(accion, new FormUrlEncodedContent(form)).Result);
        }

        // A link or control that posts back through __doPostBack, named by the end of its name.
        public string PostBack(string control, string argumento, params string[] campos)
        {
            return Post(campos.Concat(new[] { "__EVENTTARGET=" + Nombre(control), "__EVENTARGUMENT=" + argumento }).ToArray());
        }

        // The page's full name for a field or control, given the end of it.
        string Nombre(string clave)
        {
            return Regex.Matches(Html, "name=\"([^\"]*)\"|__doPostBack\\((?:'|&#39;)([^'&]*)").Cast<Match>()
                .Select(m => m.Groups[1].Value + m.Groups[2].Value).FirstOrDefault(n => n == clave || n.EndsWith("$" + clave)) ?? clave;
        }

        public string Entrar(string usuario, string clave = Clave)
        {
            Get("Account/Login.aspx");
            return Post("UserName=" + usuario, "Password=" + clave, "LoginButton=x");
        }

        // Signed in as the user, who registers the first time.
        public static Navegador Como(string usuario)
        {
            var nav = new Navegador();
            nav.Get("Account/Register.aspx");
            nav.Post("UserName=" + usuario, "Password=" + Clave, "ConfirmPassword=" + Clave, "Email=" + usuario + "@kardex.pe", "StepNextButtonButton=x");
            if (!nav.Html.Contains("Cerrar sesión"))
                nav.Entrar(usuario);
            return nav;
        }

        // Signed in as the user, whom RRHH has put in the role (made when missing) on AdminRoles.aspx.
        public static Navegador EnRol(string usuario, string rol)
        {
            Navegador nav = Como(usuario), rrhh = Como("RRHH");
            rrhh.Get("AdminRoles.aspx?user=" + usuario);
            if (!rrhh.Html.Contains(">" + rol + "<"))
                rrhh.Post("txtNewRol=" + rol, "btnCrearRol=x");
            if (!Regex.IsMatch(rrhh.Html, "lbRolesForUser.*>" + rol + "<", RegexOptions.Singleline))
                rrhh.Post("lbRoles=" + rol, "btnAgregar=x");
            return nav;
        }

        string Leer(HttpResponseMessage respuesta)
        {
            Url = respuesta.RequestMessage.RequestUri.ToString();
            return Html = respuesta.Content.ReadAsStringAsync().Result;
        }

        static string Atributo(string tag, string nombre)
        {
            Match m = Regex.Match(tag, " " + nombre + "=\"([^\"]*)\"");
            return m.Success ? m.Groups[1].Value : null;
        }
    }
}
