// Stand-in for AjaxControlToolkit's ModalPopupExtender (the package cannot be had here):
// it keeps the properties the markup sets and renders nothing, so its popup panel simply
// shows in the page.
namespace AjaxControlToolkit
{
    public class ModalPopupExtender : System.Web.UI.Control
    {
        public string TargetControlID { get; set; }
        public string PopupControlID { get; set; }
        public string CancelControlID { get; set; }
        public string OkControlID { get; set; }
        public string BackgroundCssClass { get; set; }
        public string DynamicServicePath { get; set; }
        public bool Enabled { get; set; }
    }
}
