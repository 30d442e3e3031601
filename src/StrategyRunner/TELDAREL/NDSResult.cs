using System.Runtime.Serialization;
using System.ServiceModel;

namespace TELDAREL
{
    /// <summary>
    /// Base of the data server's results (symbol lists, a run's validation report).
    /// </summary>
    [DataContract()]
    public class NDSResult : TELDARELResult
    {
        public NDSResult()
        {
        }

        public NDSResult(bool bSucceeded, FaultException oException)
            : base(bSucceeded, oException)
        {
        }
    }
}
