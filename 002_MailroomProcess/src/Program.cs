/*
 * Hosts the batch service on a named-pipe endpoint whose address comes from the first command-line
 * argument, then blocks until QuitProcess signals the static wait handle. Any startup error,
 * including a missing argument, is logged, and the host is then closed.
 */
using System;
using System.Threading;
using System.ServiceModel;
using System.Diagnostics;
using Galtarix.Server.Scheduler.Interface;

namespace MailroomProcess
{
    class Program
    {
        /// <summary>
        /// Set by BatchProcessingProcessImpl.QuitProcess to end Main's wait.
        /// </summary>
        public static EventWaitHandle m_AppTerminateWaitHandle = new EventWaitHandle(false, EventResetMode.AutoReset);

        static void Main(string[] args)
        {
            ServiceHost serviceHost = new ServiceHost(typeof(BatchProcessingProcessImpl));
            try
            {
                NetNamedPipeBinding binding = new NetNamedPipeBinding();
                // 24 hour timeout so that callback methods from the scheduler can run for a long time
                binding.ReceiveTimeout = new TimeSpan(24, 0, 0);
                Uri address = new Uri(args[0]);
                serviceHost.AddServiceEndpoint(typeof(IBatchProcessingProcess), binding, address);
                // Open must finish within 10 seconds or it throws, which goes to the catch below.
                serviceHost.Open(new TimeSpan(0, 0, 10));

                // Waiting for terminating
                m_AppTerminateWaitHandle.WaitOne();
            }
            catch (Exception ex)
            {
                Console.WriteLine(ex.Message);
                SchedulerLogger Logger = SchedulerLogger.GetInstance();
                Logger.LogMailroomProcess(LogLevel.Error, Process.GetCurrentProcess().Id, "Error in Main: " + ex.Message);
            }
            finally
            {
                Console.WriteLine("Terminating...");
                try
                {
                    // Close gets at most one second; if it throws, Abort tears the host down
                    // immediately.
                    serviceHost.Close(new TimeSpan(0, 0, 1));
                }
                catch
                {
                    serviceHost.Abort();
                }
            }
        }
    }
}
