using StrategyRunner;
using TELDAREL;

namespace StrategyRunner
{
    /// <summary>
    /// Class encapsulating the error level, messages and validation report.
    /// </summary>
    [System.Runtime.Serialization.DataContract]
    public class PublishSystemFinishedResult : NDSResult
    {
        #region ErrorSeverityEnum

        /// <summary>
        /// The severity of any validation errors found.
        /// </summary>
        public enum enuErrorSeverity
        {
            /// <summary>
            /// No errors.
            /// </summary>
            enuNoErrors = 0,

            /// <summary>
            /// Low severity.
            /// </summary>
            enuLow = 1,

            /// <summary>
            /// Medium severity.
            /// </summary>
            enuMedium = 2,

            /// <summary>
            /// High severity.
            /// </summary>
            enuHigh = 3,

            /// <summary>
            /// Critical severity.
            /// </summary>
            enuCritical = 4,
        }

        #endregion

        #region Properties

        /// <summary>
        /// Values rise with severity, from 0 for no errors to 4 for critical, so callers can
        /// compare against a threshold.
        /// </summary>
        [System.Runtime.Serialization.DataMember]
        public enuErrorSeverity ErrorSeverity { get; set; }

        /// <summary>
        /// Text of the validation report that goes with the severity.
        /// </summary>
        [System.Runtime.Serialization.DataMember]
        public string Report { get; set; }

        #endregion
    }
}
