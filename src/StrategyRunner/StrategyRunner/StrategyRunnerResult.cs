using System.Runtime.Serialization;
using System.ServiceModel;

namespace StrategyRunner
{
    /// <summary>
    /// The plain answer of a StrategyRunner server call: whether it succeeded, and the server's
    /// fault when it did not.
    /// </summary>
    [DataContract()]
    public class StrategyRunnerResult : TELDAREL.TELDARELResult
    {
        public StrategyRunnerResult()
        {
        }

        public StrategyRunnerResult(bool succeeded, FaultException exception)
            : base(succeeded, exception)
        {
        }
    }
}
