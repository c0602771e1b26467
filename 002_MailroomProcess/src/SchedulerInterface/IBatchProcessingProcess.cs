/*
 * Declares the WCF contract that a scheduler uses to drive a batch worker, with a data contract
 * for the scheduler's process id and an enum for how a batch ended. The tests call
 * InitializeProcess first, then StartProcessNextBatch followed by WaitForBatchCompletion for each
 * batch.
 */
using System;
using System.Runtime.Serialization;
using System.ServiceModel;

namespace Galtarix.Server.Scheduler.Interface
{
    /// <summary>
    /// The scheduler's contract with a batch-processing worker process.
    /// </summary>
    [ServiceContract]
    public interface IBatchProcessingProcess
    {
        [OperationContract]
        void InitializeProcess(BatchProcessingInfo Info);

        [OperationContract]
        void StartProcessNextBatch();

        [OperationContract]
        void CancelActiveBatch();

        [OperationContract]
        eBatchCompletionState WaitForBatchCompletion(TimeSpan WaitTimout);

        [OperationContract]
        void QuitProcess();
    }

    [DataContract]
    public class BatchProcessingInfo
    {
        [DataMember]
        public int SchedulerProcessID { get; set; }
    }

    [DataContract]
    public enum eBatchCompletionState
    {
        [EnumMember] Completed,
        [EnumMember] CompletedForcedTerminate,
        [EnumMember] Failed
    }
}
