// Stand-in for the ADODB COM library, which needs Windows and COM: the project only creates
// connections, so these are plain classes with nothing in them.
namespace ADODB
{
    public class Connection
    {
    }

    public class ConnectionClass : Connection
    {
    }
}
