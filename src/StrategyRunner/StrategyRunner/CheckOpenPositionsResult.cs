/*
 * Service result that reports how positions and live orders held on a server differ from those
 * held on a client. It keeps five lists: positions open on one side only, positions whose
 * quantities differ, and live orders on one side only. Succeeded and Exception come from
 * TELDARELResult.
 */
using System;
using System.Collections.Generic;
using System.Runtime.Serialization;
using System.ServiceModel;
using System.Xml.Serialization;
using DravoNo;
using VTUtility100;

namespace StrategyRunner
{
    [DataContract()]
    public class CheckOpenPositionsResult : TELDAREL.TELDARELResult
    {
        public CheckOpenPositionsResult()
        {
            try
            {
                // Each list starts empty so callers can add entries without null checks. The
                // DataContractSerializer does not run constructors, so a deserialized instance
                // gets whatever lists the message carried.
                this.OpenOnServerButNotOnClient = new List<PublisherPosition>();
                this.OpenOnClientButNotOnServer = new List<PublisherPosition>();
                this.QuantityMismatch = new List<PublisherPosition>();
                this.LiveOrdersOnServerButNotOnClient = new List<PublisherOrder>();
                this.LiveOrdersOnClientButNotOnServer = new List<PublisherOrder>();
            }
            catch (Exception ex)
            {
                modOTError.LogError(ex, ex.GetHashCode(), ex.Message, ex.StackTrace, true);
            }
        }

        /// <summary>
        /// Sets up the same empty lists as the default constructor and passes the success flag and
        /// fault on to the base result.
        /// </summary>
        public CheckOpenPositionsResult(bool succeeded, FaultException exception) : base(succeeded, exception)
        {
            try
            {
                this.OpenOnServerButNotOnClient = new List<PublisherPosition>();
                this.OpenOnClientButNotOnServer = new List<PublisherPosition>();
                this.QuantityMismatch = new List<PublisherPosition>();
                this.LiveOrdersOnServerButNotOnClient = new List<PublisherOrder>();
                this.LiveOrdersOnClientButNotOnServer = new List<PublisherOrder>();
            }
            catch (Exception ex)
            {
                modOTError.LogError(ex, ex.GetHashCode(), ex.Message, ex.StackTrace, true);
            }
        }

        [DataMember()]
        public List<PublisherPosition> OpenOnServerButNotOnClient { get; set; }

        [DataMember()]
        public List<PublisherPosition> OpenOnClientButNotOnServer { get; set; }

        [DataMember()]
        public List<PublisherPosition> QuantityMismatch { get; set; }

        [DataMember()]
        public List<PublisherOrder> LiveOrdersOnServerButNotOnClient { get; set; }

        [DataMember()]
        public List<PublisherOrder> LiveOrdersOnClientButNotOnServer { get; set; }
    }
}
