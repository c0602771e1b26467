/*
 * Runs the mailroom worker in-process through the scheduler contract and checks the queue folders,
 * the log, the console and the shared terminate handle. The static constructor writes the log
 * settings once. Each test's constructor stores the account, points the capture settings at a
 * per-process queue, resets the terminate handle and creates a fresh worker. Dispose quits that
 * worker and then deletes the queue and Done folders.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Reflection;
using System.Threading;
using System.Threading.Tasks;
using Galtarix.Server.Scheduler.Interface;
using Galtarix.Shared;
using MailroomProcess;
using Microsoft.Win32;
using Xunit;

// Plays the scheduler in-process against the real service class, with the settings that
// InstallServices stores and the capture stand-in's queue.
public class BatchProcessingTests : IDisposable
{
    static readonly string s_Root = Path.Combine(Path.GetTempPath(), "mailroom-tests-" + Process.GetCurrentProcess().Id);
    static readonly string s_Queue = Path.Combine(s_Root, "Queue");
    static readonly string s_Log = Path.Combine(s_Root, "Logs", "MailroomProcess.log");

    /// <summary>
    /// SchedulerLogger reads LogfilePath and LogLevel only once, when its single instance is
    /// created, so they are written here before any test can log. LogLevel 3 is Error (1) plus
    /// Information (2), which leaves Verbose (4) out. LogfilePath is a folder, and the logger adds
    /// MailroomProcess.log to it, which gives s_Log.
    /// </summary>
    static BatchProcessingTests()
    {
        using (RegistryKey server = Registry.LocalMachine.CreateSubKey(@"SOFTWARE\Galtarix\Transformation\4.0\Server"))
        {
            server.SetValue("LogfilePath", Path.GetDirectoryName(s_Log));
            server.SetValue("LogLevel", 3);
        }
    }

    readonly BatchProcessingProcessImpl m_Process;

    public BatchProcessingTests()
    {
        Directory.CreateDirectory(s_Queue);
        // xUnit makes a new instance for each test, so every test starts with this stored account.
        // It matches the Account value written below unless a test stores another password.
        StoreAccount("scan", "s3cret");
        using (RegistryKey standIn = Registry.LocalMachine.CreateSubKey(@"SOFTWARE\Galtarix\CaptureStandIn"))
        {
            standIn.SetValue("Account", "scan:s3cret");
            standIn.SetValue("BatchQueue", s_Queue);
        }
        // The tests of quitting, of the scheduler's end and of Main set this static handle, so it
        // is reset before the new worker is created.
        Program.m_AppTerminateWaitHandle.Reset();
        m_Process = new BatchProcessingProcessImpl();
    }

    public void Dispose()
    {
        // Quitting runs on a task with a 10-second limit, so a quit that never returns cannot hold
        // up the run. Done is removed so that later tests find no earlier batch there.
        Task.Run(() => m_Process.QuitProcess()).Wait(TimeSpan.FromSeconds(10));
        Directory.Delete(s_Queue, true);
        if (Directory.Exists(Path.Combine(s_Root, "Done")))
            Directory.Delete(Path.Combine(s_Root, "Done"), true);
    }

    static void StoreAccount(string username, string password)
    {
        string encrypted = password;
        string error = "";
        modEncryption.Encrypt(ref encrypted, "<encryption-key>", null, ref error);
        using (RegistryKey server = Registry.LocalMachine.CreateSubKey(@"SOFTWARE\Galtarix\Transformation\4.0\Server"))
        {
            server.SetValue("Username", username);
            server.SetValue("PasswordAC", encrypted);
        }
    }

    static string QueueBatch(string name, params string[] files)
    {
        string batch = Path.Combine(s_Queue, name);
        Directory.CreateDirectory(batch);
        foreach (string file in files)
            File.WriteAllText(Path.Combine(batch, file), "page " + file);
        return batch;
    }

    eBatchCompletionState RunBatch()
    {
        m_Process.StartProcessNextBatch();
        return m_Process.WaitForBatchCompletion(TimeSpan.FromSeconds(10));
    }

    [Fact]
    public void QueuedBatchCompletesAndLeavesTheQueue()
    {
        string batch = QueueBatch("batch1", "1.tif", "2.tif");
        Assert.Equal(eBatchCompletionState.Completed, RunBatch());
        Assert.False(Directory.Exists(batch));
        Assert.True(File.Exists(Path.Combine(s_Root, "Done", "batch1", "2.tif")));
        // The queue is now empty, so ProcessBatch finds no batch and the worker is expected to
        // report Failed.
        Assert.Equal(eBatchCompletionState.Failed, RunBatch());
    }

    [Fact]
    public void WrongStoredPasswordKeepsRetryingLoginUntilTheWaitEnds()
    {
        // This replaces the password stored by the constructor, so the account no longer matches
        // the Account value and every login fails. The elapsed time below shows that the 2-second
        // wait ran out rather than returning early.
        StoreAccount("scan", "wrong");
        QueueBatch("batch1", "1.tif");
        m_Process.StartProcessNextBatch();
        Stopwatch watch = Stopwatch.StartNew();
        Assert.Equal(eBatchCompletionState.CompletedForcedTerminate, m_Process.WaitForBatchCompletion(TimeSpan.FromSeconds(2)));
        Assert.InRange(watch.Elapsed.TotalSeconds, 1.5, 5);
        Assert.True(Directory.Exists(Path.Combine(s_Queue, "batch1")));
    }

    [Fact]
    public void CancelDuringABatchLeavesItQueued()
    {
        string batch = QueueBatch("batch1", "2.tif");
        // 1.tif becomes a named pipe. Files are read in name order, so reading blocks on 1.tif
        // before 2.tif is touched. The test needs mkfifo and sh on the machine.
        Process.Start("mkfifo", Path.Combine(batch, "1.tif")).WaitForExit();
        // The writer reports "open" once the stand-in has begun reading the batch's first file,
        // and lets it finish that file when told to.
        ProcessStartInfo start = new ProcessStartInfo("sh", "-c \"exec 3>1.tif; echo open; read go; echo page >&3\"");
        start.WorkingDirectory = batch;
        start.UseShellExecute = false;
        start.RedirectStandardInput = start.RedirectStandardOutput = true;
        Process writer = Process.Start(start);
        m_Process.StartProcessNextBatch();
        // The shell's open of the pipe for writing returns only once a reader has opened it, so
        // "open" means the batch is under way.
        Assert.Equal("open", writer.StandardOutput.ReadLine());
        m_Process.CancelActiveBatch();
        // Writing and exiting closes the pipe, which ends the read of 1.tif. The stop flag is
        // checked after each file, so the batch fails and stays queued.
        writer.StandardInput.WriteLine("go");
        Assert.Equal(eBatchCompletionState.Failed, m_Process.WaitForBatchCompletion(TimeSpan.FromSeconds(10)));
        Assert.True(Directory.Exists(batch));
    }

    [Fact]
    public void QuitEndsTheBatchThreadAndReleasesMain()
    {
        QueueBatch("batch1", "1.tif");
        Assert.Equal(eBatchCompletionState.Completed, RunBatch());
        Assert.True(Task.Run(() => m_Process.QuitProcess()).Wait(TimeSpan.FromSeconds(10)));
        Assert.True(Program.m_AppTerminateWaitHandle.WaitOne(0));
    }

    [Fact]
    public void EndOfTheSchedulerProcessQuits()
    {
        Process scheduler = Process.Start("sleep", "30");
        m_Process.InitializeProcess(new BatchProcessingInfo { SchedulerProcessID = scheduler.Id });
        scheduler.Kill();
        Assert.True(Program.m_AppTerminateWaitHandle.WaitOne(TimeSpan.FromSeconds(10)));
    }

    [Fact]
    public void LogKeepsInformationAndHoldsBackVerbose()
    {
        QueueBatch("batch1", "1.tif");
        RunBatch();
        string log = File.ReadAllText(s_Log);
        // SchedulerLogger writes each line as the level name, then [process id], then the message.
        // This text therefore needs the worker to log at Information from this test process.
        Assert.Contains("Information [" + Process.GetCurrentProcess().Id + "] STAThread: Start ProcessBatch", log);
        Assert.DoesNotContain("Verbose", log);
        Assert.DoesNotContain("StartProcessNextBatch", log);
    }

    static void Main(params string[] args)
    {
        // Program.Main is private and static, so it is reached by reflection. Because of params,
        // Main() passes an empty array.
        typeof(Program).GetMethod("Main", BindingFlags.NonPublic | BindingFlags.Static).Invoke(null, new object[] { args });
    }

    [Fact]
    public void MainServesTheAddressUntilReleased()
    {
        StringWriter output = new StringWriter();
        TextWriter console = Console.Out;
        Console.SetOut(output);
        try
        {
            Thread main = new Thread(() => Main("net.pipe://localhost/mailroom-tests"));
            main.Start();
            // Main runs on its own thread because it blocks. If it is still running after 2
            // seconds, it is waiting on the terminate handle.
            Assert.False(main.Join(TimeSpan.FromSeconds(2)));
            Assert.DoesNotContain("Terminating", output.ToString());
            Program.m_AppTerminateWaitHandle.Set();
            Assert.True(main.Join(TimeSpan.FromSeconds(10)));
            Assert.EndsWith(Environment.NewLine + "Terminating..." + Environment.NewLine, output.ToString());
            Assert.DoesNotContain("Error", File.ReadAllText(s_Log));

            output.GetStringBuilder().Clear();
            // With no arguments, the test expects Program.Main to print the
            // IndexOutOfRangeException message and then Terminating..., rather than throw.
            Main();
            Assert.Equal("Index was outside the bounds of the array." + Environment.NewLine + "Terminating..." + Environment.NewLine, output.ToString());
        }
        finally
        {
            Console.SetOut(console);
        }
    }
}
