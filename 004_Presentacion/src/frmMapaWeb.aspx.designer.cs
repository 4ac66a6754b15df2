namespace Presentacion
{
    public partial class frmMapaWeb
    {
        protected global::System.Web.UI.WebControls.TreeView WebSiteMapTreeView;
        protected global::System.Web.UI.WebControls.SiteMapDataSource SiteMapDataSource1;
    }
}
