using System;
using System.Data;
using System.Runtime.Serialization;
using System.ServiceModel;
using TELDAREL;
using DravoNo;
using VTUtility100;

namespace StrategyRunner
{
    /// <summary>
    /// Contains the trading signal produced by a strategy for a symbol at a given date.
    /// </summary>
    [DataContract()]
    public class SignalInfo : IComparable
    {
        /// <summary>
        /// Leaves Symbol null, so Key, the descriptions and CompareTo throw and end in their catch
        /// blocks until Symbol is set.
        /// </summary>
        public SignalInfo()
        {
        }

        /// <summary>
        /// The symbol reference is stored as given, not copied.
        /// </summary>
        public SignalInfo(int strategyId, SymbolInfo symbol)
        {
            try
            {
                this.Symbol = symbol;
                this.StrategyId = strategyId;
            }
            catch (Exception ex)
            {
                modOTError.LogError(ex, ex.GetHashCode(), ex.Message, ex.StackTrace, true);
            }
        }
        /// <summary>
        /// Expects the columns Symbol, Country, Exchange, Type (a byte cast to enuSymbolType),
        /// StrategyId, SignalDate and Signal. Field&lt;T&gt; throws on a missing column or a null
        /// in a non-nullable column. The error is logged and the properties not yet assigned keep
        /// their defaults.
        /// </summary>
        public SignalInfo(DataRow order)
        {
            try
            {
                this.Symbol = new SymbolInfo(order.Field<string>("Symbol"), order.Field<string>("Country"), order.Field<string>("Exchange"), (enuSymbolType)order.Field<byte>("Type"));
                this.StrategyId = order.Field<int>("StrategyId");
                this.Date = order.Field<DateTime>("SignalDate");
                this.Signal = order.Field<int>("Signal");
            }
            catch (Exception ex)
            {
                modOTError.LogError(ex, ex.GetHashCode(), ex.Message, ex.StackTrace, true);
            }
        }
        /// <summary>
        /// Copies only Symbol, StrategyId and Signal. The target's Date and DataXML are left as
        /// they were, and the Symbol reference is shared.
        /// </summary>
        public void CopyTo(SignalInfo signalTo)
        {
            try
            {
                signalTo.Symbol = Symbol;
                signalTo.StrategyId = StrategyId;
                signalTo.Signal = Signal;
            }
            catch (Exception ex)
            {
                modOTError.LogError(ex, ex.GetHashCode(), ex.Message, ex.StackTrace, true);
            }
        }

        /// <summary>
        /// Strategy 7, symbol key K and date 2015-03-02 09:30:00 give "7;K;20150302093000". Whole
        /// seconds are the finest part, so signals differing by less than a second share a key.
        /// </summary>
        public string Key
        {
            get { return this.StrategyId.ToString("0") + ";" + this.Symbol.Key + ";" + this.Date.ToString("yyyyMMddHHmmss"); }
        }
        /// <summary>
        /// Symbol for which the Vote has been produced.
        /// </summary>
        [DataMember()]
        public SymbolInfo Symbol { get; set; }

        /// <summary>
        /// Strategy that produced the Vote.
        /// </summary>
        [DataMember()]
        public int StrategyId { get; set; }

        /// <summary>
        /// Vote date specified by the producer.
        /// </summary>
        [DataMember()]
        public DateTime Date { get; set; }

        /// <summary>
        /// The vote (a trading signal).
        /// </summary>
        [DataMember()]
        public int Signal { get; set; }

        /// <summary>
        /// Strategy-specific data.
        /// </summary>
        [DataMember()]
        public string DataXML { get; set; }

        /// <summary>
        /// Writes this object's primary properties in a human-readable string, writing only the symbol name
        /// (useful when the symbol info is displayed separately).
        /// </summary>
        public string ShortDescription()
        {
            try
            {
                // Writes only Symbol.Symbol, where the overload below writes the whole symbol.
                return string.Format("StrategyId={0},Symbol={1},Date={2},Signal={3}",
                   this.StrategyId, this.Symbol.Symbol.ToString(), this.Date, this.Signal);
            }
            catch (Exception ex)
            {
                modOTError.LogError(ex, ex.GetHashCode(), ex.Message, ex.StackTrace, true);
                return "";
            }
        }

        /// <summary>
        /// Writes this object's primary properties in a human-readable string, including the strategy name.
        /// </summary>
        public string ShortDescription(string strategyName)
        {
            try
            {
                return string.Format("StrategyId={0},StrategyName={1},Symbol={2},Date={3},Signal={4}",
                   this.StrategyId, strategyName, this.Symbol.ToString(), this.Date, this.Signal);
            }
            catch (Exception ex)
            {
                modOTError.LogError(ex, ex.GetHashCode(), ex.Message, ex.StackTrace, true);
                return "";
            }
        }

        /// <summary>
        /// Writes this object's primary properties in a human-readable string.
        /// </summary>
        public override string ToString()
        {
            try
            {
                return string.Format("StrategyId={0},Symbol={1},Date={2},Signal={3}",
                this.StrategyId, this.Symbol.ToString(), this.Date, this.Signal);
            }
            catch (Exception ex)
            {
                modOTError.LogError(ex, ex.GetHashCode(), ex.Message, ex.StackTrace, true);
                return "";
            }
        }

        /// <summary>
        /// Compares this object with the specified object by symbol, strategy, date and signal,
        /// returning 0 if all of them are identical.
        /// </summary>
        /// <param name="obj">Object to compare this instance to.</param>
        /// <returns>0 if equal.</returns>
        public int CompareTo(object obj)
        {
            // Compares by symbol, then strategy, then date, then signal. A failed cast or a null
            // Symbol is logged and reported as 0, meaning equal.
            try
            {
                SignalInfo voteInfo = (SignalInfo)obj;

                int result;

                result = this.Symbol.CompareTo(voteInfo.Symbol);
                if (result != 0) return result;
                result = this.StrategyId.CompareTo(voteInfo.StrategyId);
                if (result != 0) return result;
                result = this.Date.CompareTo(voteInfo.Date);
                if (result != 0) return result;
                result = this.Signal.CompareTo(voteInfo.Signal);
                if (result != 0) return result;
                return 0;
            }
            catch (Exception e)
            {
                modOTError.LogError(e, e.GetHashCode(), e.Message, e.StackTrace, true);
                return 0;
            }
        }
    }
}
