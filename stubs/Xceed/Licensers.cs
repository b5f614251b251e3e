// Stand-in for the licensers of Xceed SmartUI and Xceed Grid (commercial libraries, not to be had here).
// Only what 005 calls: the key an application sets before it uses the controls. No control is stood in for.
namespace Xceed.SmartUI
{
    public static class Licenser
    {
        public static string LicenseKey { get; set; }
    }
}

namespace Xceed.Grid
{
    public static class Licenser
    {
        public static string LicenseKey { get; set; }
    }
}
