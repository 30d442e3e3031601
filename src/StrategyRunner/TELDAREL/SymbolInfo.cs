/*
 * Identifies a tradable instrument by symbol, country, exchange and a type code, with an optional
 * DataXML payload. Key, CompareTo, ToString and the CSV methods each render or compare these
 * fields, and positions use an instance as their leading sort field. Every method except the Key
 * getter catches and logs its own exceptions.
 */
using System;

using DravoNo;

namespace TELDAREL
{
    /// <summary>
    /// SymbolInfo data contract.
    /// </summary>
    [System.Runtime.Serialization.DataContract]
    public class SymbolInfo: IComparable
    {
        [System.Runtime.Serialization.DataMember] 
        public string Symbol;

        [System.Runtime.Serialization.DataMember] 
        public string Country;

        [System.Runtime.Serialization.DataMember] 
        public string Exchange;

        /// <summary>
        /// Key and ToCSV write the numeric value of this enum, while ToString writes its name.
        /// </summary>
        [System.Runtime.Serialization.DataMember]
        public enuSymbolType Type;

        /// <summary>
        /// Not set by the constructor and not used by Key, CompareTo, ToString or ToCSV.
        /// </summary>
        [System.Runtime.Serialization.DataMember]
        public string DataXML;

        /// <summary>
        /// Constructor.
        /// </summary>
        /// <param name="symbol">Symbol.</param>
        /// <param name="country">Country.</param>
        /// <param name="exchange">Exchange.</param>
        /// <param name="type">Type.</param>
        public SymbolInfo(string symbol, string country, string exchange, enuSymbolType type)
        {
            try
            {
                this.Symbol = symbol;
                this.Country = country;
                this.Exchange = exchange;
                this.Type = type;
            }
            catch (Exception oException)
            {
                DravoNo.modOTError.LogError(oException, oException.GetHashCode(), oException.Message, oException.StackTrace, true);    // log error
            }
        }

        /// <summary>
        /// Returns a key to this symbol.
        /// </summary>
        public string Key
        {
            get
            {
                // Uses the same three fields as CompareTo but keeps their case and leaves out
                // Exchange. For example, symbol ABC, country C and type 2 give ABC;C;2, and a null
                // Symbol or Country becomes empty text. Two symbols that differ only in letter
                // case compare equal but have different keys.
                return this.Symbol + ";" + this.Country + ";" + (int)this.Type;
            }
        }

        /// <summary>
        /// Returns a string representation of this symbol.
        /// </summary>
        /// <returns>String.</returns>
        public override string ToString()
        {
            string sString;

            try
            {
                sString = string.Format("Symbol={0},Country={1},Exchange={2},Type={3}",
                            this.Symbol,
                            this.Country,
                            this.Exchange,
                            this.Type);
            }
            catch (Exception oException)
            {
                DravoNo.modOTError.LogError(oException, oException.GetHashCode(), oException.Message, oException.StackTrace, true);    // log error
                sString = "";
            }

            return sString;
        }

        /// <summary>
        /// CSV.
        /// </summary>
        /// <param name="separator">Separator.</param>
        /// <returns>CSV.</returns>
        public string ToCSV(char separator)
        {
            string sString;
            string sQuote;

            try
            {
                // Tab-separated output is unquoted; any other separator wraps the three text
                // fields in double quotes, and the type number is never quoted. With a comma the
                // result looks like "ABC","C","X",2, and with a tab it is ABC<tab>C<tab>X<tab>2.
                sQuote = (separator == '\t') ? string.Empty : "\"";

                sString = string.Format("{1}{2}{1}{0}{1}{3}{1}{0}{1}{4}{1}{0}{5}",
                                        separator,
                                        sQuote,
                                        this.Symbol,
                                        this.Country,
                                        this.Exchange,
                                        (int)this.Type);
            }
            catch (Exception oException)
            {
                DravoNo.modOTError.LogError(oException, oException.GetHashCode(), oException.Message, oException.StackTrace, true);    // log error
                sString = "";
            }

            return (sString);
        }

        /// <summary>
        /// CSV.
        /// </summary>
        /// <returns>CSV.</returns>
        public string ToCSV()
        {
            try
            {
                return this.ToCSV(',');
            }
            catch (Exception oException)
            {
                DravoNo.modOTError.LogError(oException, oException.GetHashCode(), oException.Message, oException.StackTrace, true);    // log error
                return "";
            }
        }

        /// <summary>
        /// Comparer.
        /// </summary>
        /// <param name="obj">Object to compare.</param>
        /// <returns>Results.</returns>
        public int CompareTo(Object obj)
        {
            try
            {
                SymbolInfo oOtherSymbol = (SymbolInfo)obj;

                // The comparison is case-insensitive and culture-sensitive, and a null string
                // sorts before any non-null one. Exchange is not compared.
                int nCompare = string.Compare(this.Symbol, oOtherSymbol.Symbol, true);
                if (nCompare != 0)
                    return nCompare;

                nCompare = string.Compare(this.Country, oOtherSymbol.Country, true);
                if (nCompare != 0)
                    return nCompare;

                // Enum values compare by their numeric value.
                nCompare = this.Type.CompareTo(oOtherSymbol.Type);
                if (nCompare != 0)
                    return nCompare;

                return 0;
            }
            catch (Exception oException)
            {
                DravoNo.modOTError.LogError(oException, oException.GetHashCode(), oException.Message, oException.StackTrace, true);    // log error
                // A null or non-SymbolInfo argument fails above and ends here, so it compares as
                // equal.
                return 0;
            }
        }
    }
}
