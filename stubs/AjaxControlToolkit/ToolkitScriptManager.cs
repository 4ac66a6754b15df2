// Stand-in for AjaxControlToolkit's ToolkitScriptManager (the package cannot be had here):
// a plain ScriptManager, so UpdatePanels keep working.
namespace AjaxControlToolkit
{
    public class ToolkitScriptManager : System.Web.UI.ScriptManager
    {
    }
}
