// Stand-in for Crystal Reports (not to be had here). The program names this type only in the
// ToolboxBitmap attribute of its Cached* report components.
namespace CrystalDecisions.Shared
{
    public class ExportOptions
    {
    }
}
