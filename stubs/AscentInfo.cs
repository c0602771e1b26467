// Stand-in for the capture system's installation info (a host program that is not on these
// machines): its program folder and title come from the values "ExePath" and "AppTitle" under
// HKLM\SOFTWARE\Galtarix\CaptureStandIn.
using Galtarix.Stubs;

namespace Galtarix.AC7.Mailroom.Common
{
    public static class AscentInfo
    {
        public static string ExePath
        {
            get { return CaptureStandIn.Setting("ExePath"); }
        }

        public static string AppTitleWithoutVersion
        {
            get { return CaptureStandIn.Setting("AppTitle"); }
        }
    }
}
