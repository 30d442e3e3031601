/*
 * Serializable account record holding an id, a name, a MaxBPPercent value, XML text and the list
 * of StrategyInfo entries assigned to the account. The constructor starts that list empty, and
 * ContainsStrategy scans it for a matching strategy Id.
 */
using System;
using System.Collections.Generic;
using System.Runtime.Serialization;
using System.ServiceModel;
using VTUtility100;
using DravoNo;

namespace StrategyRunner
{
    [DataContract()]
    public class AccountInfo
    {
        [DataMember()]
        public int Id;

        [DataMember()]
        public string Name;

        [DataMember()]
        public double MaxBPPercent;
        
        [DataMember()]
        public List<StrategyRunner.StrategyInfo> Strategies;

        [DataMember()]
        public string DataXML;

        public AccountInfo(int id, string name, double maxBPPercent)
        {
            try
            {
                Id = id;
                Name = name;
                MaxBPPercent = maxBPPercent;
                Strategies = new List<StrategyRunner.StrategyInfo>();
            }
            catch (Exception ex)
            {
                modOTError.LogError(ex, ex.GetHashCode(), ex.Message, ex.StackTrace, true);
            }
        }

        public bool ContainsStrategy(int id)
        {
            try
            {
                // Linear scan that stops at the first entry whose Id matches, so duplicate Ids
                // make no difference. If Strategies is null the loop throws, the error is logged
                // and false is returned.
                foreach (StrategyRunner.StrategyInfo st in Strategies)
                {
                    if (st.Id == id)
                        return true;
                }

                return false;
            }
            catch (Exception ex)
            {
                modOTError.LogError(ex, ex.GetHashCode(), ex.Message, ex.StackTrace, true);
                return false;
            }
        }
    }
}
