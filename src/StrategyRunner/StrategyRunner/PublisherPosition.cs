/*
 * Holds one trading position as a data contract: the symbol, the owning strategy or system id,
 * entry and exit dates and prices, quantities, profit/loss figures and equity. A position is
 * filled either from constructor arguments or from a DataTable row through SetFromDataRow. CopyTo
 * pushes its values into a PositionInfo block. ConstructId and Key build semicolon-separated
 * identifiers, and the description methods build log-style text. The two comparison methods order
 * positions field by field, the second with rounding. Every method except the Key getter catches
 * its own exceptions, logs them through modOTError.LogError and returns an empty string, zero or a
 * partly filled object instead of throwing.
 */
using System;
using System.Data;

using TELDAREL;
using DravoNo;
using System.Runtime.Serialization;

namespace StrategyRunner
{
    /// <summary>
    /// PublisherPosition data contract.
    /// </summary>
    [System.Runtime.Serialization.DataContract]
    public class PublisherPosition: IComparable
    {
        #region Members

        /// <summary>
        /// Set by the first constructor and by SetFromDataRow. It is shown by the descriptions but
        /// not copied by CopyTo and not used in either comparison.
        /// </summary>
        [System.Runtime.Serialization.DataMember]
        public string TradePlanName;

        /// <summary>
        /// Only the first constructor sets this. SetFromDataRow, CopyTo, the descriptions and the
        /// comparisons never read or write it.
        /// </summary>
        [System.Runtime.Serialization.DataMember] 
        public string StrategyName;
        #endregion

        #region Constructors

        /// <summary>
        /// Constructor.
        /// </summary>
        /// <param name="strategyId">Strategy id.</param>
        /// <param name="strategyName">Strategy name.</param>
        /// <param name="symbol">Symbol.</param>
        public PublisherPosition(int strategyId, string strategyName, string tradePlanName, SymbolInfo symbol)
        {
            // Only the symbol, strategy id, both names and an empty Id are set here. Dates stay at
            // DateTime.MinValue, numeric fields stay zero and FromLegacySystem stays false until
            // something assigns them.
            try
            {
                this.Symbol = symbol;
                this.StrategyId = strategyId;
                this.Id = string.Empty;
                this.StrategyName = strategyName;
                this.TradePlanName = tradePlanName;
            }
            catch (Exception oException)
            {
                DravoNo.modOTError.LogError(oException, oException.GetHashCode(), oException.Message, oException.StackTrace, true);    // log error
            }
        }

        /// <summary>
        /// Constructor.
        /// </summary>
        /// <param name="positionRow">Position row.</param>
        /// <param name="systems">True if this is a system position (false if a strategy one). This affects where the strategy id is stored.</param>
        public PublisherPosition(DataRow positionRow, bool systems)
        {
            try
            {
                // SetFromDataRow logs its own failures and does not rethrow, so a bad row yields a
                // partly filled position rather than an exception from this constructor.
                this.SetFromDataRow(positionRow, systems);
            }
            catch (Exception oException)
            {
                DravoNo.modOTError.LogError(oException, oException.GetHashCode(), oException.Message, oException.StackTrace, true);    // log error
            }
        }

        #endregion

        #region Set

        /// <summary>
        /// Set from .Net DataTable position row.
        /// </summary>
        /// <param name="position"></param>
        /// <param name="systems">True if this is a system position (false if a strategy one). This affects where the strategy id is stored.</param>
        public void SetFromDataRow(DataRow position, bool systems)
        {
            // Fields are assigned one by one in this order. A missing column, or a DBNull in a
            // value-type column, makes Field<T> throw and stops the copy at that point: earlier
            // fields hold the row's values, later ones keep their previous values, and the error
            // is only logged.
            try
            {
                // Field<byte> unboxes exactly, so the Type column must be byte-typed; an int
                // column throws here. DataXML of the new SymbolInfo is left unset.
                this.Symbol = new SymbolInfo(position.Field<string>("Symbol"), position.Field<string>("Country"), position.Field<string>("Exchange"), (enuSymbolType)(position.Field<byte>("Type")));
                // System rows carry the id in SystemId together with a FromLegacySystem flag.
                // Strategy rows use StrategyId and are always marked as not legacy.
                if (systems)
                {
                    this.StrategyId = position.Field<int>("SystemId");
                    this.FromLegacySystem = position.Field<bool>("FromLegacySystem");
                }
                else
                {
                    this.StrategyId = position.Field<int>("StrategyId");
                    this.FromLegacySystem = false;
                }
                this.EntryDate = position.Field<DateTime>("EntryDate");
                this.Id = position.Field<string>("Id");
                this.EntryPrice = position.Field<decimal>("EntryPrice");
                this.Quantity = position.Field<int>("Quantity");
                this.QuantityPerc = position.Field<double>("QuantityPerc");
                this.CloseableQuantity = position.Field<int>("CloseableQuantity");
                this.CloseableQuantityPerc = position.Field<double>("CloseableQuantityPerc");
                this.ExitDate = position.Field<DateTime>("ExitDate");
                this.ExitPrice = position.Field<decimal>("ExitPrice");
                this.LastPrice = position.Field<decimal>("LastPrice");
                this.CurrentPL = position.Field<decimal>("CurrentPL");
                this.CurrentPLPerc = position.Field<double>("CurrentPLPerc");
                this.RealizedPL = position.Field<decimal>("RealizedPL");
                this.RealizedPLPerc = position.Field<double>("RealizedPLPerc");
                this.Equity = position.Field<decimal>("Equity");
                this.FundingStyle = position.Field<byte>("FundingStyle");
                
                // PortfolioId, LastExecutionPrice and StrategyName are not read from the row and
                // keep whatever they held before.
                this.TradePlanName = position.Field<string>("TradePlanName");
            }
            catch (Exception oException)
            {
                DravoNo.modOTError.LogError(oException, oException.GetHashCode(), oException.Message, oException.StackTrace, true);    // log error
            }
        }

        /// <summary>
        /// Copy this position to the position block passed.
        /// </summary>
        /// <param name="positionTo">Target position block.</param>
        public void CopyTo(PositionInfo positionTo)
        {
            // Copies every contract value except TradePlanName and StrategyName. SymbolInfo is a
            // class, so the source and the target share the same Symbol instance afterwards. A
            // null target throws on the first assignment; the error is logged and nothing is
            // copied.
            try
            {
                positionTo.Symbol = this.Symbol;
                positionTo.StrategyId = this.StrategyId;
                positionTo.PortfolioId = this.PortfolioId;
                positionTo.EntryDate = this.EntryDate;
                positionTo.Id = this.Id;
                positionTo.EntryPrice = this.EntryPrice;
                positionTo.Quantity = this.Quantity;
                positionTo.QuantityPerc = this.QuantityPerc;
                positionTo.CloseableQuantity = this.CloseableQuantity;
                positionTo.CloseableQuantityPerc = this.CloseableQuantityPerc;
                positionTo.ExitDate = this.ExitDate;
                positionTo.ExitPrice = this.ExitPrice;
                positionTo.LastPrice = this.LastPrice;
                positionTo.CurrentPL = this.CurrentPL;
                positionTo.CurrentPLPerc = this.CurrentPLPerc;
                positionTo.RealizedPL = this.RealizedPL;
                positionTo.RealizedPLPerc = this.RealizedPLPerc;
                positionTo.Equity = this.Equity;
                positionTo.FundingStyle = this.FundingStyle;
                positionTo.LastExecutionPrice = this.LastExecutionPrice;
                positionTo.FromLegacySystem = this.FromLegacySystem;
            }
            catch (Exception oException)
            {
                DravoNo.modOTError.LogError(oException, oException.GetHashCode(), oException.Message, oException.StackTrace, true);    // log error
            }
        }

        #endregion

        #region Accessors

        /// <summary>
        /// Construct id.
        /// </summary>
        /// <param name="openingOrderDate">Date of opening order (not position entry as fills can happen after order submission date).</param>
        /// <param name="direction">Direction.</param>
        /// <returns></returns>
        public string ConstructId(DateTime openingOrderDate, int direction)
        {
            try
            {
                // Delegates to the static overload with this position's StrategyId and Symbol, so
                // both must be set before calling.
                return ConstructId(this.StrategyId, this.Symbol, openingOrderDate, direction);
            }
            catch (Exception oException)
            {
                DravoNo.modOTError.LogError(oException, oException.GetHashCode(), oException.Message, oException.StackTrace, true);    // log error
                return "";
            }
        }

        /// <summary>
        /// Construct id.
        /// </summary>
        /// <param name="strategyId">Strategy id.</param>
        /// <param name="symbol">Position symbol.</param>
        /// <param name="openingOrderDate">Date of opening order (not position entry as fills can happen after order submission date).</param>
        /// <param name="direction">Direction.</param>
        /// <returns>PositionInfo id.</returns>
        public static string ConstructId(int strategyId, SymbolInfo symbol, DateTime openingOrderDate, int direction)
        {
            string sKey;

            try
            {
                // The parts are date;direction;country;type;symbol;strategy, and Exchange is not
                // included. The sign of direction picks the letter: 5 or 1 gives L, -1 gives S, 0
                // gives U. For example, strategy 7, symbol ABC, country C, type 2 and direction -1
                // give <yyyyMMddHHmmss>;S;C;2;ABC;7, with the order date written to the second.
                sKey = openingOrderDate.ToString("yyyyMMddHHmmss") + ";" + ((direction > 0) ? "L" : ((direction < 0) ? "S" : "U")) + ";" + symbol.Country + ";" + ((byte)symbol.Type) + ";" + symbol.Symbol + ";" + strategyId.ToString("0");
                return sKey;
            }
            catch (Exception oException)
            {
                DravoNo.modOTError.LogError(oException, oException.GetHashCode(), oException.Message, oException.StackTrace, true);    // log error
                // A null symbol ends up here through a NullReferenceException, so the caller gets
                // an empty id instead of an exception.
                return "";
            }
        }

        /// <summary>
        /// Returns a key to this record.
        /// </summary>
        public string Key
        {
            get
            {
                // There is no try/catch here, so a null Symbol throws to the caller. The order is
                // symbol key, entry date, strategy id, for example ABC;C;2;<yyyyMMddHHmmss>;7.
                // Unlike ConstructId it uses EntryDate and has no direction, so the two strings
                // are not interchangeable.
                return this.Symbol.Key + ";" + this.EntryDate.ToString("yyyyMMddHHmmss") + ";" + this.StrategyId.ToString("0");
            }
        }

        #endregion

        #region Properties

        [System.Runtime.Serialization.DataMember]
        public SymbolInfo Symbol { get; set; }

        [System.Runtime.Serialization.DataMember]
        public string Id { get; set; }

        /// <summary>
        /// Has no DataMember attribute, so a DataContractSerializer round trip drops it and it
        /// comes back false. CopyTo still passes it on.
        /// </summary>
        public bool FromLegacySystem { get; set; }

        [System.Runtime.Serialization.DataMember]
        public int StrategyId { get; set; }

        /// <summary>
        /// Not read by SetFromDataRow and not compared; only CopyTo passes it on.
        /// </summary>
        [System.Runtime.Serialization.DataMember]
        public int PortfolioId { get; set; }

        [System.Runtime.Serialization.DataMember]
        public DateTime EntryDate { get; set; }

        [System.Runtime.Serialization.DataMember]
        public decimal EntryPrice { get; set; }

        [System.Runtime.Serialization.DataMember]
        public DateTime ExitDate { get; set; }

        [System.Runtime.Serialization.DataMember]
        public decimal ExitPrice { get; set; }

        [System.Runtime.Serialization.DataMember]
        public int Quantity { get; set; }

        [System.Runtime.Serialization.DataMember]
        public double QuantityPerc { get; set; }

        /// <summary>
        /// A CloseableQuantity of zero is what the description methods treat as a closed position.
        /// </summary>
        [System.Runtime.Serialization.DataMember]
        public int CloseableQuantity { get; set; }

        [System.Runtime.Serialization.DataMember]
        public double CloseableQuantityPerc { get; set; }

        /// <summary>
        /// Never set by the constructors or SetFromDataRow. CopyTo copies it, but neither
        /// comparison uses it.
        /// </summary>
        [System.Runtime.Serialization.DataMember]
        public decimal LastExecutionPrice { get; set; }

        [System.Runtime.Serialization.DataMember]
        public decimal LastPrice { get; set; }

        [System.Runtime.Serialization.DataMember]
        public decimal CurrentPL { get; set; }

        [System.Runtime.Serialization.DataMember]
        public double CurrentPLPerc { get; set; }

        [System.Runtime.Serialization.DataMember]
        public decimal RealizedPL { get; set; }

        [System.Runtime.Serialization.DataMember]
        public double RealizedPLPerc { get; set; }

        [System.Runtime.Serialization.DataMember]
        public decimal Equity { get; set; }

        [System.Runtime.Serialization.DataMember]
        public byte FundingStyle { get; set; }

        #endregion

        #region ToString

        /// <summary>
        /// A very short description of this position.
        /// </summary>
        /// <returns>Short description.</returns>
        public string VeryShortDescription()
        {
            string sDescription;

            try
            {
                // Joins strategy id, trade plan name, symbol, local entry time and quantity with
                // semicolons. ToLocalTime treats an Unspecified-kind date as UTC and shifts it by
                // the local offset.
                sDescription = string.Format("{0};{1};{2};{3};{4}",
                                            this.StrategyId,
                                            this.TradePlanName,
                                            this.Symbol.Symbol.ToString(),
                                            this.EntryDate.ToLocalTime(),
                                            this.Quantity);
            }
            catch (Exception oException)
            {
                DravoNo.modOTError.LogError(oException, oException.GetHashCode(), oException.Message, oException.StackTrace, true);    // log error
                // A null Symbol ends up here, so the description is empty rather than partial.
                sDescription = "";
            }

            return sDescription;
        }

        /// <summary>
        /// A short description of this position.
        /// </summary>
        /// <returns>Short description.</returns>
        public string ShortDescriptionNoStrategy()
        {
            string sDescription;

            try
            {
                // A zero closeable quantity is treated as fully closed, and the text then shows
                // the exit date and the total Quantity. Otherwise it shows the still-closeable
                // quantity and leaves out the exit date. For example, Quantity 100 with
                // CloseableQuantity 40 prints Quantity=40.
                if (this.CloseableQuantity == 0)
                    sDescription = string.Format("Symbol={0},EntryDate={1},ExitDate={2},Quantity={3}",
                                                this.Symbol.Symbol.ToString(),
                                                this.EntryDate.ToLocalTime(),
                                                this.ExitDate.ToLocalTime(),
                                                this.Quantity);
                else
                    sDescription = string.Format("Symbol={0},EntryDate={1},Quantity={2}",
                                                this.Symbol.Symbol.ToString(),
                                                this.EntryDate.ToLocalTime(),
                                                this.CloseableQuantity);
            }
            catch (Exception oException)
            {
                DravoNo.modOTError.LogError(oException, oException.GetHashCode(), oException.Message, oException.StackTrace, true);    // log error
                sDescription = "";
            }

            return sDescription;
        }

        /// <summary>
        /// A short description of this position.
        /// </summary>
        /// <returns>Short description.</returns>
        public string ShortDescription()
        {
            string sDescription;

            try
            {
                // Uses the same closed/open split as ShortDescriptionNoStrategy, with the strategy
                // id and a name in front. The name slot is filled from TradePlanName.
                if (this.CloseableQuantity == 0)
                    sDescription = string.Format("StrategyId={0},StrategyName={1},Symbol={2},EntryDate={3},ExitDate={4},Quantity={5}",
                                                this.StrategyId,
                                                this.TradePlanName,
                                                this.Symbol.Symbol.ToString(),
                                                this.EntryDate.ToLocalTime(),
                                                this.ExitDate.ToLocalTime(),
                                                this.Quantity);
                else
                    sDescription = string.Format("StrategyId={0},StrategyName={1},Symbol={2},EntryDate={3},Quantity={4}",
                                                this.StrategyId,
                                                this.TradePlanName,
                                                this.Symbol.Symbol.ToString(),
                                                this.EntryDate.ToLocalTime(),
                                                this.CloseableQuantity);
            }
            catch (Exception oException)
            {
                DravoNo.modOTError.LogError(oException, oException.GetHashCode(), oException.Message, oException.StackTrace, true);    // log error
                sDescription = "";
            }

            return sDescription;
        }

        /// <summary>
        /// A short description of this position.
        /// </summary>
        /// <returns>Short description.</returns>
        public string ShortDescription(string strategyName)
        {
            string sDescription;

            try
            {
                // Unlike the parameterless overload, this one always prints the exit date and the
                // total Quantity whatever CloseableQuantity holds, and it takes the name from the
                // caller.
                sDescription = string.Format("StrategyId={0},StrategyName={1},Symbol={2},EntryDate={3},ExitDate{4},Quantity={5}",
                                                this.StrategyId,
                                                strategyName,
                                                this.Symbol.Symbol,
                                                this.EntryDate.ToLocalTime(),
                                                this.ExitDate.ToLocalTime(),
                                                this.Quantity);
            }
            catch (Exception oException)
            {
                DravoNo.modOTError.LogError(oException, oException.GetHashCode(), oException.Message, oException.StackTrace, true);    // log error
                sDescription = "";
            }

            return sDescription;
        }

        #endregion
 
        #region CompareTo
        /// <summary>
        /// Comparer.
        /// </summary>
        /// <param name="obj">Object to compare.</param>
        /// <returns>Results.</returns>
        public int CompareTo(Object obj)
        {
            // Orders first by symbol, then strategy id, then entry date, so a sort groups each
            // symbol's positions by strategy in time order. The price, quantity, P/L and equity
            // fields only break ties. Id, PortfolioId, the two names, FundingStyle,
            // LastExecutionPrice and FromLegacySystem are never compared, so positions that differ
            // only in those compare as equal.
            try
            {
                // The argument must be a PublisherPosition. Any other type is logged and compares as
                // equal (0).
                PublisherPosition oOtherPosition = (PublisherPosition)obj;
                int nCompare;

                // Delegates to SymbolInfo.CompareTo, which ignores letter case and Exchange. If
                // that call fails it logs and returns 0, so the comparison goes on to StrategyId.
                nCompare = this.Symbol.CompareTo(oOtherPosition.Symbol);
                if (nCompare != 0)
                    return nCompare;

                nCompare = this.StrategyId.CompareTo(oOtherPosition.StrategyId);
                if (nCompare != 0)
                    return nCompare;

                nCompare = this.EntryDate.CompareTo(oOtherPosition.EntryDate);
                if (nCompare != 0)
                    return nCompare;

                nCompare = this.EntryPrice.CompareTo(oOtherPosition.EntryPrice);
                if (nCompare != 0)
                    return nCompare;

                nCompare = this.CloseableQuantity.CompareTo(oOtherPosition.CloseableQuantity);
                if (nCompare != 0)
                    return nCompare;

                nCompare = this.CloseableQuantityPerc.CompareTo(oOtherPosition.CloseableQuantityPerc);
                if (nCompare != 0)
                    return nCompare;

                nCompare = this.ExitDate.CompareTo(oOtherPosition.ExitDate);
                if (nCompare != 0)
                    return nCompare;

                nCompare = this.ExitPrice.CompareTo(oOtherPosition.ExitPrice);
                if (nCompare != 0)
                    return nCompare;

                nCompare = this.CurrentPL.CompareTo(oOtherPosition.CurrentPL);
                if (nCompare != 0)
                    return nCompare;

                nCompare = this.CurrentPLPerc.CompareTo(oOtherPosition.CurrentPLPerc);
                if (nCompare != 0)
                    return nCompare;

                nCompare = this.RealizedPL.CompareTo(oOtherPosition.RealizedPL);
                if (nCompare != 0)
                    return nCompare;

                nCompare = this.RealizedPLPerc.CompareTo(oOtherPosition.RealizedPLPerc);
                if (nCompare != 0)
                    return nCompare;

                nCompare = this.Quantity.CompareTo(oOtherPosition.Quantity);
                if (nCompare != 0)
                    return nCompare;

                nCompare = this.QuantityPerc.CompareTo(oOtherPosition.QuantityPerc);
                if (nCompare != 0)
                    return nCompare;

                nCompare = this.Equity.CompareTo(oOtherPosition.Equity);
                if (nCompare != 0)
                    return nCompare;

                nCompare = this.LastPrice.CompareTo(oOtherPosition.LastPrice);
                if (nCompare != 0)
                    return nCompare;

                // All sixteen compared fields are equal.
                return 0;
            }
            catch (Exception oException)
            {
                DravoNo.modOTError.LogError(oException, oException.GetHashCode(), oException.Message, oException.StackTrace, true);    // log error
                // A failed comparison reports the two items as equal instead of throwing out of a
                // sort.
                return 0;
            }
        }

        /// <summary>
        /// Comparer for basic position info.
        /// This is designed for the comparison of position info from real systems with positions deduced from historical data.
        /// </summary>
        /// <param name="obj">Object to compare.</param>
        /// <param name="numDecimals">Number of decimals prices and realized P/L are rounded to before comparing.</param>
        /// <param name="daily">True if trading on end of day bars.</param>
        /// <returns>Results.</returns>
        public int CompareTo_BasicInfo(Object obj, int numDecimals, bool daily)
        {
            // Uses a subset of CompareTo's order: symbol, strategy, entry date, rounded entry
            // price, closeable quantity, exit date, rounded exit price, rounded realized P/L and
            // quantity. The percentages, current P/L, equity and last price are skipped.
            try
            {
                PublisherPosition oOtherPosition = (PublisherPosition)obj;
                int nCompare;

                nCompare = this.Symbol.CompareTo(oOtherPosition.Symbol);
                if (nCompare != 0)
                    return nCompare;

                nCompare = this.StrategyId.CompareTo(oOtherPosition.StrategyId);
                if (nCompare != 0)
                    return nCompare;

                nCompare = this.EntryDate.CompareTo(oOtherPosition.EntryDate);
                if (nCompare != 0)
                    return nCompare;

                // Both sides are rounded to numDecimals, with midpoints rounded away from zero,
                // before comparing. With numDecimals 2, 10.125 becomes 10.13 and 10.1249 becomes
                // 10.12, so 10.125 matches 10.13 while 10.1249 sorts below both. A numDecimals
                // outside 0 to 28 makes Math.Round throw; the error is logged and the method
                // returns 0.
                nCompare = Math.Round(this.EntryPrice, numDecimals, MidpointRounding.AwayFromZero).CompareTo(Math.Round(oOtherPosition.EntryPrice, numDecimals, MidpointRounding.AwayFromZero));
                if (nCompare != 0)
                    return nCompare;

                nCompare = this.CloseableQuantity.CompareTo(oOtherPosition.CloseableQuantity);
                if (nCompare != 0)
                    return nCompare;

                // Dates are compared exactly, with no rounding or tolerance.
                nCompare = this.ExitDate.CompareTo(oOtherPosition.ExitDate);
                if (nCompare != 0)
                    return nCompare;

                nCompare = Math.Round(this.ExitPrice, numDecimals, MidpointRounding.AwayFromZero).CompareTo(Math.Round(oOtherPosition.ExitPrice, numDecimals, MidpointRounding.AwayFromZero));
                if (nCompare != 0)
                    return nCompare;

                nCompare = Math.Round(this.RealizedPL, numDecimals, MidpointRounding.AwayFromZero).CompareTo(Math.Round(oOtherPosition.RealizedPL, numDecimals, MidpointRounding.AwayFromZero));
                if (nCompare != 0)
                    return nCompare;

                nCompare = this.Quantity.CompareTo(oOtherPosition.Quantity);
                if (nCompare != 0)
                    return nCompare;

                return 0;
            }
            catch (Exception oException)
            {
                DravoNo.modOTError.LogError(oException, oException.GetHashCode(), oException.Message, oException.StackTrace, true);    // log error
                return 0;
            }
        }
        #endregion
    }
}
