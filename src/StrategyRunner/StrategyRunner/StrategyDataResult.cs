/*
 * Carries the outcome of a strategy data request, adding to the base result a no-data flag, the
 * strategy's info and its data as XML text.
 */
using System.ServiceModel;
using System.Runtime.Serialization;

namespace StrategyRunner
{
    #region Data Structures
    [DataContract]
    public class StrategyDataResult : TELDAREL.TELDARELResult
    {
        [DataMember]
        public bool NoData;
        [DataMember]
        public StrategyInfo Strategy;
        [DataMember]
        public string DataXML;

        public StrategyDataResult()
        { }

        public StrategyDataResult(bool bSucceeded, FaultException oException) : base(bSucceeded, oException)
        {
        }
    }
    #endregion

}
