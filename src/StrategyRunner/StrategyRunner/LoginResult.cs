using System.Collections.Generic;
using System.Runtime.Serialization;
using System.ServiceModel;

namespace StrategyRunner
{
    /// <summary>
    /// The server's answer to a login: the user's strategies (subscribed and owned), the accounts
    /// that hold them and the customer number.
    /// </summary>
    [DataContract()]
    public class LoginResult : TELDAREL.TELDARELResult
    {
        [DataMember()]
        public List<StrategyInfo> StrategiesSubscribed;

        [DataMember()]
        public List<StrategyInfo> StrategiesOwned;

        [DataMember()]
        public List<AccountInfo> Accounts;

        [DataMember()]
        public int CustNum;

        public LoginResult()
        {
        }

        public LoginResult(bool succeeded, FaultException exception)
            : base(succeeded, exception)
        {
        }
    }
}
