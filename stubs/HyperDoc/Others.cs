// Stand-ins for the HyperDoc host's type libraries TSLPresents, TSLLinks, TSLLOG and
// CyneniaUtilities. The host's interop names these classes as types only; the project calls none
// of their members.
namespace TSLPresents
{
    public class Presents
    {
    }
}

namespace TSLLinks
{
    public class Links
    {
    }
}

namespace TSLLOG
{
    public class Logger
    {
    }
}

namespace CyneniaUtilities
{
    public class EventMan
    {
    }
}
