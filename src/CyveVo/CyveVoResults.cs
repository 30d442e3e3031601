using System.Collections.Generic;
using System.Runtime.Serialization;
using System.ServiceModel;

namespace CyveVo
{
    /// <summary>
    /// The plain answer of a CyveVo server call: whether it succeeded, and the server's fault when
    /// it did not.
    /// </summary>
    [DataContract()]
    public class CyveVoResult : TELDAREL.TELDARELResult
    {
        public CyveVoResult()
        {
        }

        public CyveVoResult(bool succeeded, FaultException exception)
            : base(succeeded, exception)
        {
        }
    }

    /// <summary>
    /// An account's settings as the server keeps them (connection, trade settings, preferences,
    /// broker link, status, history), as XML.
    /// </summary>
    [DataContract()]
    public class LoadAccountResult : TELDAREL.TELDARELResult
    {
        [DataMember()]
        public string DataXML;
    }

    [DataContract()]
    public class OpenOrdersResult : TELDAREL.TELDARELResult
    {
        [DataMember()]
        public List<OrderInfo> Orders;
    }

    [DataContract()]
    public class OpenPositionsResult : TELDAREL.TELDARELResult
    {
        [DataMember()]
        public List<PositionInfo> Positions;
    }

    [DataContract()]
    public class SetClientOpenPositionsResult : TELDAREL.TELDARELResult
    {
    }

    [DataContract()]
    public class UpdateBrokerInfoResult : TELDAREL.TELDARELResult
    {
    }
}
