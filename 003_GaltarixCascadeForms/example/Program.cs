// Example caller of the engine's typed COM surface: creates the line detector and calls it.
using System;
using Galtarix.Cascade.Forms;

static class Program
{
    static void Main()
    {
        try
        {
            CscLinesDetection detector = new CscLinesDetection();
            detector.Clear();
            Console.WriteLine("Line detector created and cleared.");
        }
        catch (Exception ex) when (ex is DllNotFoundException || ex is System.Runtime.InteropServices.COMException || ex is TypeLoadException)
        {
            Console.WriteLine("The native forms engine is not installed on this machine: " + ex.GetType().Name);
        }
    }
}
