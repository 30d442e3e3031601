using System;
using System.ServiceModel;
using System.Threading;
using System.Runtime.Serialization;

using StrategyRunner;

namespace TELDAREL
{
    /// <summary>
    /// Contains an AsyncResult object that references a specific Operation.
    /// </summary>
    [DataContract]
    public class TELDARELAsyncResult<T> : IAsyncResult
    {
        #region Constants
        /// <summary>
        /// Lock waits time out after 30 seconds, and a timeout throws an ApplicationException from
        /// ReaderWriterLock.
        /// </summary>
        private const int LOCK_TIMEOUT = 30000;
        #endregion

        #region Private fields
        /// <summary>
        /// The data that needs to be returned for the Asynchronous Operation
        /// </summary>
        private T moData;
        /// <summary>
        /// The user state data that was passed to us when they started the call.
        /// </summary>
        private object moState;
        /// <summary>
        /// The function pointer that is going to be called back to indicate
        /// that the operation has completed
        /// </summary>
        private System.AsyncCallback moCallback;
        /// <summary>
        /// Indicates that the operation has completed
        /// </summary>
        private bool mbCompleted;
        /// <summary>
        /// Event raised when the operation is complete
        /// </summary>
        private System.Threading.ManualResetEvent moWaitHandle;

        private System.Threading.ReaderWriterLock moSyncLock;
        #endregion


        /// <summary>
        /// ctor. Initializes the object.
        /// </summary>
        /// <param name="oData">The data associated with the async call</param>
        /// <param name="oState">State object associated with the async call</param>
        /// <param name="oCallback">Delegate object to call once the response is received</param>
        public TELDARELAsyncResult(T oData, Object oState, AsyncCallback oCallback)
        {
            try
            {
                moData = oData;
                moState = oState;
                moCallback = oCallback;

                // The writer lock here makes the wait handle and the flag visible to readers on
                // other threads that take the reader lock.
                moSyncLock = new System.Threading.ReaderWriterLock();
                moSyncLock.AcquireWriterLock(LOCK_TIMEOUT);
                try
                {
                    moWaitHandle = new System.Threading.ManualResetEvent(false);
                    mbCompleted = false;
                }
                finally
                {
                    moSyncLock.ReleaseWriterLock();
                }
            }
            catch (Exception ex)
            {

                // A failure is logged and swallowed, which can leave the object with a null lock
                // or wait handle so that later members throw.
                DravoNo.modOTError.LogError(ex, ex.GetHashCode(), ex.Message, ex.StackTrace, true);
            }
        }

        #region Public properties

        /// <summary>
        /// IAsyncResult object public get interface
        /// </summary>
        [DataMember()]
        public System.Object AsyncState
        {
            get
            {
                return moState;
            }
        }

        /// <summary>
        /// IAsyncResult object public get interface
        /// </summary>
        [DataMember()]
        public System.Threading.WaitHandle AsyncWaitHandle
        {
            get
            {
                // Only the read of the reference is guarded; callers then wait on the handle
                // outside the lock.
                moSyncLock.AcquireReaderLock(LOCK_TIMEOUT);
                try
                {
                    return moWaitHandle;
                }
                finally
                {
                    moSyncLock.ReleaseReaderLock();
                }

            }
        }

        /// <summary>
        /// IAsyncResult object public get interface
        /// </summary>
        public bool IsCompleted
        {
            get
            {
                moSyncLock.AcquireReaderLock(LOCK_TIMEOUT);
                try
                {
                    return mbCompleted;
                }
                finally
                {
                    moSyncLock.ReleaseReaderLock();
                }
            }
        }

        /// <summary>
        /// IAsyncResult object public get/set interface
        /// </summary>
        public bool CompletedSynchronously
        {
            // Not guarded by the lock, and set by whoever completes the operation.
            get;
            set;
        }

        /// <summary>
        /// AsyncResult object public get only interface
        /// </summary>
        [DataMember()]
        public T Data
        {
            get
            {
                return moData;
            }
        }

        #endregion

        #region Public methods

        /// <summary>
        /// AsyncResult object public method interface
        /// </summary>
        public void SignalCompletion()
        {
            try
            {
                moSyncLock.AcquireWriterLock(LOCK_TIMEOUT);

                try
                {
                    mbCompleted = true;
                    // A ManualResetEvent stays signaled, so every later wait on this handle
                    // returns at once.
                    moWaitHandle.Set();
                }
                finally
                {
                    moSyncLock.ReleaseWriterLock();
                }
            }
            catch (Exception ex)
            {

                DravoNo.modOTError.LogError(ex, ex.GetHashCode(), ex.Message, ex.StackTrace, true);
            }
        }

        /// <summary>
        /// AsyncResult object public method interface
        /// </summary>
        public void InvokeCallback()
        {
            try
            {
                if (moCallback != null)
                {
                    //Invoke the callback...
                    moCallback.Invoke(this);
                }
            }
            catch (Exception ex)
            {

                // Exceptions thrown by the callback are logged and never reach the caller.
                DravoNo.modOTError.LogError(ex, ex.GetHashCode(), ex.Message, ex.StackTrace, true);
            }
        }

        #endregion
    }
}
