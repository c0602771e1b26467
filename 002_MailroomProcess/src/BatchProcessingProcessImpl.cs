/*
 * Runs mailroom batches on a dedicated single-threaded-apartment worker thread for a scheduler
 * process that drives it through service calls. One shared instance serves all calls concurrently,
 * so the service threads and the worker talk only through two flags and three events. The start
 * event wakes the worker for one batch, the finished event reports back to WaitForBatchCompletion,
 * and the terminated event lets shutdown wait until the worker has finished. Callers are expected
 * to call InitializeProcess, then StartProcessNextBatch and WaitForBatchCompletion in pairs, then
 * QuitProcess, which also runs by itself when the scheduler process exits.
 */
using System;
using System.ServiceModel;
using System.Diagnostics;
using Galtarix.AC7.Server.Mailroom;
using Galtarix.Shared;
using Galtarix.Server.Scheduler.Interface;
using System.Threading;
using Microsoft.Win32;

namespace MailroomProcess
{
    /// <summary>
    /// Single instance with multiple concurrency means each client call runs on whichever service
    /// thread receives it, against the same fields as every other call and the worker thread.
    /// </summary>
    [ServiceBehavior(InstanceContextMode = InstanceContextMode.Single, ConcurrencyMode = ConcurrencyMode.Multiple, IncludeExceptionDetailInFaults = true)]
    class BatchProcessingProcessImpl : IBatchProcessingProcess, IDisposable
    {
        
        /// <summary>
        /// Key passed to modEncryption.Decrypt for the stored password; its value is not used
        /// anywhere else.
        /// </summary>
        const string SECKEY = "<encryption-key>";
        Thread m_STAThread;
        clsMailroom m_MailroomServer;
        /// <summary>
        /// Set by StopSTAThread to ask the worker to end and cleared by each StartProcessNextBatch;
        /// the worker checks it after each wake-up and after each second of a login retry pause.
        /// </summary>
        bool m_bExit;
        /// <summary>
        /// Result of the worker's last ProcessBatch call, read by WaitForBatchCompletion only after
        /// the finished event has been signalled.
        /// </summary>
        bool m_bBatchProcessed;
        /// <summary>
        /// Auto-reset, so each Set releases one wait by the worker, either for a batch or, during
        /// shutdown, so it can see the exit flag.
        /// </summary>
        AutoResetEvent m_StartBatchEvent;
        AutoResetEvent m_BatchFinshedEvent;
        /// <summary>
        /// Manual-reset, so once the worker has ended every later wait on it returns at once.
        /// </summary>
        ManualResetEvent m_STAThreadTerminated;
        Process m_SchedulerProcess;
        SchedulerLogger m_Logger;
        int m_ProcessId;

        /// <summary>
        /// All events start unsignalled, so the worker blocks until the first StartProcessNextBatch
        /// and a completion wait blocks until a batch finishes.
        /// </summary>
        public BatchProcessingProcessImpl()
        {
            m_Logger = SchedulerLogger.GetInstance();
            m_ProcessId = Process.GetCurrentProcess().Id;
            m_StartBatchEvent = new AutoResetEvent(false);
            m_BatchFinshedEvent = new AutoResetEvent(false);
            m_STAThreadTerminated = new ManualResetEvent(false);
            m_Logger.LogMailroomProcess(LogLevel.Verbose, m_ProcessId, "MailroomProcess started");
        }

        void IDisposable.Dispose()
        {
            m_StartBatchEvent.Close();
            m_BatchFinshedEvent.Close();
            m_STAThreadTerminated.Close();
        }

        /// <summary>
        /// Ties this process's lifetime to the scheduler's: with EnableRaisingEvents set, the
        /// Exited handler runs QuitProcess when that process ends. An unknown id makes
        /// GetProcessById throw, and that or any other error is logged and returned to the caller
        /// as a FaultException.
        /// </summary>
        public void InitializeProcess(BatchProcessingInfo Info)
        {
            try
            {
                m_Logger.LogMailroomProcess(LogLevel.Verbose, m_ProcessId, "Start InitializeProcess");
                int ProcessId = Info.SchedulerProcessID;
                m_SchedulerProcess = Process.GetProcessById(ProcessId);
                m_SchedulerProcess.EnableRaisingEvents = true;
                m_SchedulerProcess.Exited += new EventHandler(SchedulerImpl_Exited);
                m_Logger.LogMailroomProcess(LogLevel.Verbose, m_ProcessId, "End InitializeProcess");
            }
            catch (Exception ex)
            {
                m_Logger.LogMailroomProcess(LogLevel.Error, m_ProcessId, ex.Message);
                throw new FaultException(ex.Message);
            }
        }

        /// <summary>
        /// The worker thread is created on the first call only; later calls just wake it.
        /// </summary>
        public void StartProcessNextBatch()
        {
            try
            {
                m_Logger.LogMailroomProcess(LogLevel.Verbose, m_ProcessId, "StartProcessNextBatch");
                Console.WriteLine("StartProcessNextBatch");
                m_bExit = false;
                StartSTAThread();
                // Clearing the finished event first drops a signal left from an earlier batch
                // whose completion was never awaited, so the next WaitForBatchCompletion waits for
                // this batch.
                m_BatchFinshedEvent.Reset();
                // If the worker has just started and is still logging in, the auto-reset event
                // stays signalled until it reaches its wait, so the request is not lost.
                m_StartBatchEvent.Set();
            }
            catch (Exception ex)
            {
                m_Logger.LogMailroomProcess(LogLevel.Error, m_ProcessId, ex.Message);
                throw new FaultException(ex.Message);
            }
        }

        public void CancelActiveBatch()
        {
            try
            {
                m_Logger.LogMailroomProcess(LogLevel.Verbose, m_ProcessId, "CancelActiveBatch");
                Console.WriteLine("CancelActiveBatch");
                // StopBatch is static, so no reference to the worker's mailroom object is needed;
                // the finished event is still set once ProcessBatch returns.
                clsMailroom.StopBatch();
            }
            catch (Exception ex)
            {
                m_Logger.LogMailroomProcess(LogLevel.Error, m_ProcessId, ex.Message);
                throw new FaultException(ex.Message);
            }
        }

        /// <summary>
        /// A timeout gives CompletedForcedTerminate without stopping the batch; otherwise the
        /// stored ProcessBatch result picks Completed or Failed. With a 30-minute timeout and a
        /// batch that returns true after 10 minutes, the wait ends at 10 minutes and yields
        /// Completed. A successful wait consumes the auto-reset signal, so a second call for the
        /// same batch waits again.
        /// </summary>
        public eBatchCompletionState WaitForBatchCompletion(TimeSpan WaitTimout)
        {
            eBatchCompletionState Result = eBatchCompletionState.Failed;
            m_Logger.LogMailroomProcess(LogLevel.Verbose, m_ProcessId, "Start WaitForBatchCompletion");
            Console.WriteLine("WaitForBatchCompletion");
            try
            {
                bool batchCompleted = m_BatchFinshedEvent.WaitOne(WaitTimout);
                if (batchCompleted == false)
                {
                    Result = eBatchCompletionState.CompletedForcedTerminate;
                }
                else if (m_bBatchProcessed == true)
                {
                    Result = eBatchCompletionState.Completed;
                }
                else
                {
                    Result = eBatchCompletionState.Failed;
                }
            }
            catch (Exception ex)
            {
                m_Logger.LogMailroomProcess(LogLevel.Error, m_ProcessId, ex.Message);
                throw new FaultException(ex.Message);
            }
            m_Logger.LogMailroomProcess(LogLevel.Verbose, m_ProcessId, "End WaitForBatchCompletion");
            return Result;
        }

        /// <summary>
        /// Stops the worker first so it can log out, then releases Main's wait so the host closes
        /// and the process ends. It also runs from SchedulerImpl_Exited when the scheduler process
        /// goes away.
        /// </summary>
        public void QuitProcess()
        {
            try
            {
                Console.WriteLine("QuitProcess before StopSTAThread...");
                this.StopSTAThread();
                Console.WriteLine("QuitProcess after StopSTAThread...");
            }            
            catch (Exception ex)
            {
                m_Logger.LogMailroomProcess(LogLevel.Error, m_ProcessId, ex.Message);
                throw new FaultException(ex.Message);
            }
            m_Logger.LogMailroomProcess(LogLevel.Verbose, m_ProcessId, "Terminating... ");
            Program.m_AppTerminateWaitHandle.Set();
        }

        void StartSTAThread()
        {
            m_Logger.LogMailroomProcess(LogLevel.Verbose, m_ProcessId, "StartSTAThread");
            Console.WriteLine("StartSTAThread");
            // m_STAThread is never cleared, so one worker serves every batch for the life of this
            // object.
            if (m_STAThread == null)
            {
                m_STAThread = new Thread(new ParameterizedThreadStart(BatchProcessingProcessImpl.STAThreadFunc));
                // Apartment state has to be set before Start; the mailroom object is created and
                // used only on this thread.
                m_STAThread.SetApartmentState(ApartmentState.STA);
                m_STAThread.Name = "STAThread";
                m_STAThread.Start(this);
                // This object is passed to the thread as context (see STAThreadFunc)
            }
        }

        /// <summary>
        /// Setting the exit flag before the start event makes the woken worker break out instead of
        /// running another batch. StopBatch lets a batch in progress end, and the final wait blocks
        /// until the worker has logged out or given up on login. Errors are logged but not
        /// rethrown, so QuitProcess still signals termination.
        /// </summary>
        void StopSTAThread()
        {
            m_Logger.LogMailroomProcess(LogLevel.Verbose, m_ProcessId, "Start StopSTAThread");
            Console.WriteLine("Start StopSTAThread");
            try
            {
                if (m_STAThread != null)
                {
                    m_bExit = true;
                    clsMailroom.StopBatch();
                    m_StartBatchEvent.Set();
                    m_STAThreadTerminated.WaitOne();
                }
            }
            catch (Exception ex)
            {
                m_Logger.LogMailroomProcess(LogLevel.Error, m_ProcessId, ex.Message);
                Console.WriteLine(ex.Message);
            }
            m_Logger.LogMailroomProcess(LogLevel.Verbose, m_ProcessId, "End StopSTAThread");
            Console.WriteLine("End StopSTAThread");
        }

        private static void STAThreadFunc(Object me)
        {
            BatchProcessingProcessImpl This = (BatchProcessingProcessImpl)me;
            This.STAProcessBatchLoop();
        }

        /// <summary>
        /// Login happens once, on this thread, before any batch; a failed Login is retried every 60
        /// seconds until it succeeds or exit is requested.
        /// </summary>
        private void STAProcessBatchLoop()
        {
            String strUsername="";
            String strPassword = "";
            String strSalt = "";
            GetLoginDataFromRegistry(ref strUsername, ref strPassword);
            Console.WriteLine("Starting KC Login...");
            if (m_MailroomServer == null)
            {
                try
                {
                    m_MailroomServer = new clsMailroom(clsMailroom.eBatchMode.eBatch, null, "");
                    // If the first Login fails and the exit flag is set 25 seconds into the pause,
                    // the check after the next one-second sleep sees it, signals termination and
                    // returns without a second attempt.
                    while (!m_MailroomServer.Login(ref strSalt, false, strUsername, strPassword))
                    {
                        /* Wait 60 sec before retry but check for terminating every second */
                        for (int i = 0; i < 60; i++)
                        {
                            Thread.Sleep(1000);
                            if (m_bExit)
                            {
                                m_STAThreadTerminated.Set();
                                return;
                            }
                        }
                    }
                }
                catch (Exception ex)
                {
                    // No caller can catch on this thread: log, and let StopSTAThread's wait end.
                    m_Logger.LogMailroomProcess(LogLevel.Error, m_ProcessId, ex.Message);
                    m_STAThreadTerminated.Set();
                    return;
                }
            }
            Console.WriteLine("KC Login finished.");
            m_Logger.LogMailroomProcess(LogLevel.Information, m_ProcessId, "Login to Galtarix Capture successful");
            while (!m_bExit)
            {
                Console.WriteLine("STAThread: m_StartBatchEvent.WaitOne.");
                m_StartBatchEvent.WaitOne();
                // The exit flag tells a wake-up from StopSTAThread apart from a batch request.
                if (this.m_bExit)
                {
                    break;
                }
                m_Logger.LogMailroomProcess(LogLevel.Information, m_ProcessId, "STAThread: Start ProcessBatch");
                Console.WriteLine("STAThread: Start ProcessBatch");
                // The result is stored before the finished event is set, so WaitForBatchCompletion
                // reads this batch's value.
                this.m_bBatchProcessed = this.m_MailroomServer.ProcessBatch(0, false, true, false);
                m_Logger.LogMailroomProcess(LogLevel.Information, m_ProcessId, "STAThread: Finished ProcessBatch");
                Console.WriteLine("STAThread: Finished ProcessBatch");
                m_BatchFinshedEvent.Set();
                // Runs after the finished signal, so the caller's wait is not delayed by the
                // collection.
                GC.Collect();
            }
            // Reached only by leaving the batch loop; the early returns above end the thread
            // without Logout.
            if (m_MailroomServer != null)
            {
                m_MailroomServer.Logout();
            }
            // Signalled last, so StopSTAThread returns only after Logout.
            m_STAThreadTerminated.Set();
        }

        /// <summary>
        /// Reads the service credentials from a local-machine registry key. A missing key leaves
        /// both arguments unchanged, and missing values become empty strings. Any exception is
        /// logged rather than thrown, so the worker still attempts Login with whatever was read.
        /// </summary>
        private static void GetLoginDataFromRegistry(ref String Username, ref String Password)
        {
            try
            {
                String strDecryptError = "";
                RegistryKey LM;
                RegistryKey RK;

                LM = Registry.LocalMachine;
                String AC7Settings = @"SOFTWARE\Galtarix\Transformation\4.0\Server";
                RK = LM.OpenSubKey(AC7Settings);
                if (RK != null)
                {
                    Username = RK.GetValue("Username", "").ToString();
                    Password = RK.GetValue("PasswordAC", "").ToString();
                    RK.Close();
                    // The stored password is decrypted in place; a decrypt error is logged.
                    modEncryption.Decrypt(ref Password, SECKEY, ref strDecryptError);
                    if (strDecryptError.Length > 0)
                    {
                        SchedulerLogger.GetInstance().LogMailroomProcess(LogLevel.Error, Process.GetCurrentProcess().Id, strDecryptError);
                    }
                }
            }
            catch(Exception ex)
            {
                SchedulerLogger Logger = SchedulerLogger.GetInstance();
                int ProcessId = Process.GetCurrentProcess().Id;
                Logger.LogMailroomProcess(LogLevel.Error, ProcessId, ex.Message);
            }
        }

        /// <summary>
        /// Runs when the watched scheduler process exits and shuts this process down without
        /// waiting for a QuitProcess call from the scheduler.
        /// </summary>
        void SchedulerImpl_Exited(object sender, EventArgs e)
        {
            m_Logger.LogMailroomProcess(LogLevel.Verbose, m_ProcessId, "Event Scheduler Exited");
            this.QuitProcess();
        }
    }
}
