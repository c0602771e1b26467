// Stand-in for the capture system (a host program that is not on these machines): the settings
// that its stand-ins read from their own registry key, HKLM\SOFTWARE\Galtarix\CaptureStandIn.
using Microsoft.Win32;

namespace Galtarix.Stubs
{
    public static class CaptureStandIn
    {
        public const string KeyPath = @"SOFTWARE\Galtarix\CaptureStandIn";

        public static string Setting(string name)
        {
            using (RegistryKey key = Registry.LocalMachine.OpenSubKey(KeyPath))
            {
                return key == null ? "" : (key.GetValue(name, "") ?? "").ToString();
            }
        }
    }
}
