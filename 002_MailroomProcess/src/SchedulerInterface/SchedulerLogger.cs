using System;
using System.IO;
using Microsoft.Win32;

namespace Galtarix.Server.Scheduler.Interface
{
    /// <summary>
    /// Levels of a log line; the stored LogLevel setting is the sum of the levels it keeps.
    /// </summary>
    [Flags]
    public enum LogLevel
    {
        Error = 1,
        Information = 2,
        Verbose = 4
    }

    /// <summary>
    /// Writes the server's log lines to MailroomProcess.log in the folder of the LogfilePath setting,
    /// keeping the levels that the LogLevel setting lets through.
    /// </summary>
    public class SchedulerLogger
    {
        const string ServerKey = @"SOFTWARE\Galtarix\Transformation\4.0\Server";
        static readonly SchedulerLogger s_Instance = new SchedulerLogger();
        readonly object m_Lock = new object();
        readonly string m_LogFile;
        readonly LogLevel m_Levels = LogLevel.Error | LogLevel.Information;

        SchedulerLogger()
        {
            string folder = Path.Combine(Galtarix.Shared.modMain.LocalPath(), "Logs");
            using (RegistryKey key = Registry.LocalMachine.OpenSubKey(ServerKey))
            {
                if (key != null)
                {
                    folder = key.GetValue("LogfilePath", folder).ToString();
                    m_Levels = (LogLevel)Convert.ToInt32(key.GetValue("LogLevel", (int)m_Levels));
                }
            }
            m_LogFile = Path.Combine(folder, "MailroomProcess.log");
        }

        public static SchedulerLogger GetInstance()
        {
            return s_Instance;
        }

        public void LogMailroomProcess(LogLevel Level, int ProcessId, string Message)
        {
            if ((m_Levels & Level) == 0)
                return;
            lock (m_Lock)
            {
                Directory.CreateDirectory(Path.GetDirectoryName(m_LogFile));
                File.AppendAllText(m_LogFile, string.Format("{0:yyyy-MM-dd HH:mm:ss.fff} {1} [{2}] {3}{4}", DateTime.Now, Level, ProcessId, Message, Environment.NewLine));
            }
        }
    }
}
