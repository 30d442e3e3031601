/*
 * Service result carrying a raw byte payload, a HasData flag and XML text, with Succeeded and
 * Exception taken from TELDARELResult.
 */
using System.Runtime.Serialization;
using System.ServiceModel;
using System.Xml.Serialization;

namespace StrategyRunner
{
    [DataContract()]
    public class VoteLineResult : TELDAREL.TELDARELResult
    {
        [DataMember()]
        public byte[] VoteLineData;

        [DataMember()]
        public bool HasData;

        [DataMember()]
        public string DataXML;

        public VoteLineResult()
        {
        }

        public VoteLineResult(bool cucceeded, FaultException exception)
            : base(cucceeded, exception)
        {

        }
    }
}
