// Stand-in for the product's main installer and the capture system's installer (not on these
// machines): records what they would record on a fresh machine, under /opt/galtarix.
// Run as root: csharp stubs/SeedInstallation.csx
using System.IO;
using Microsoft.Win32;

string root = "/opt/galtarix";
string server = Path.Combine(root, "Server");
string capture = Path.Combine(root, "Capture");
var queue = Directory.CreateDirectory(Path.Combine(capture, "Queue"));
var serverFolder = Directory.CreateDirectory(server);
// The service programs that the installers would put there; InstallServices registers them.
File.WriteAllText(Path.Combine(server, "ServerSchedulerService.exe"), "");
File.WriteAllText(Path.Combine(capture, "KBModuleService.exe"), "");

using (RegistryKey product = Registry.LocalMachine.CreateSubKey(@"SOFTWARE\Galtarix\Transformation"))
    product.SetValue("ProductName", "Galtarix Transformation");
using (RegistryKey settings = Registry.LocalMachine.CreateSubKey(@"SOFTWARE\Galtarix\Transformation\4.0\Server"))
    settings.SetValue("ServerPath", server);
using (RegistryKey standIn = Registry.LocalMachine.CreateSubKey(@"SOFTWARE\Galtarix\CaptureStandIn"))
{
    standIn.SetValue("ExePath", capture);
    standIn.SetValue("AppTitle", "Galtarix Capture");
    standIn.SetValue("Account", "admin:admin");
    standIn.SetValue("BatchQueue", Path.Combine(capture, "Queue"));
}
System.Console.WriteLine("Seeded the installation under " + root);
