// Stand-in for Crystal Reports (not to be had here). The program's Cached* report components take
// it in GetCustomizedCacheKey and never read it.
namespace CrystalDecisions.Shared
{
    public class RequestContext
    {
    }
}
