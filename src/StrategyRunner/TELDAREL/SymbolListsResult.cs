using System.ServiceModel;
using System.Runtime.Serialization;
using System.Collections.Generic;

namespace TELDAREL
{
    // Result containing a list of symbol lists (each list is a dictionary of symbol info records).
    [System.Runtime.Serialization.DataContractAttribute]
    public class SymbolListsResult : NDSResult
    {
        #region Members

        [System.Runtime.Serialization.DataMember]
        public List<SymbolListInfo> SymbolLists;

        [System.Runtime.Serialization.DataMember]
        public string DataXML;

        #endregion

        #region Constructors

        /// <summary>
        /// A parameterless constructor so serializers and callers can create an empty result.
        /// </summary>
        public SymbolListsResult() : base() { }
        /// <summary>
        /// Passes the success flag and any fault straight to NDSResult.
        /// </summary>
        public SymbolListsResult(bool bSucceeded, FaultException oException) : base(bSucceeded, oException) { }

        #endregion
    }
}
