// Stand-in for the capture system's mailroom server (a host program that is not on these
// machines). Its settings, under HKLM\SOFTWARE\Galtarix\CaptureStandIn: "Account", the one capture
// account as "user:password", and "BatchQueue", the folder whose subfolders are the batches waiting
// to be processed. A processed batch moves to the folder "Done" beside the queue folder.
using System;
using System.IO;
using System.Linq;
using Galtarix.Stubs;

namespace Galtarix.AC7.Server.Mailroom
{
    public class clsMailroom
    {
        public enum eBatchMode
        {
            eBatch
        }

        static volatile bool s_bStop;
        bool m_bLoggedIn;

        public clsMailroom(eBatchMode Mode, object Owner, string Name)
        {
        }

        public bool Login(ref string Salt, bool Interactive, string Username, string Password)
        {
            string account = CaptureStandIn.Setting("Account");
            m_bLoggedIn = account.Length > 0 && account == Username + ":" + Password;
            return m_bLoggedIn;
        }

        public void Logout()
        {
            m_bLoggedIn = false;
        }

        /// <summary>
        /// Processes the oldest waiting batch file by file; false when none waits, when not logged
        /// in, or when StopBatch stopped it (the batch then stays queued).
        /// </summary>
        public bool ProcessBatch(int BatchId, bool Interactive, bool Unattended, bool ShowProgress)
        {
            s_bStop = false;
            string queue = CaptureStandIn.Setting("BatchQueue");
            if (!m_bLoggedIn || !Directory.Exists(queue))
                return false;
            DirectoryInfo batch = new DirectoryInfo(queue).GetDirectories().OrderBy(d => d.CreationTimeUtc).ThenBy(d => d.Name).FirstOrDefault();
            if (batch == null)
                return false;
            foreach (FileInfo file in batch.GetFiles().OrderBy(f => f.Name))
            {
                using (FileStream stream = file.OpenRead())
                    stream.CopyTo(Stream.Null);
                if (s_bStop)
                    return false;
            }
            string done = Path.Combine(Path.GetDirectoryName(Path.GetFullPath(queue).TrimEnd(Path.DirectorySeparatorChar)), "Done");
            Directory.CreateDirectory(done);
            batch.MoveTo(Path.Combine(done, batch.Name));
            return true;
        }

        public static void StopBatch()
        {
            s_bStop = true;
        }
    }
}
