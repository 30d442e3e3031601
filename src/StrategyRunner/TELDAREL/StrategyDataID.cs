/*
 * Defines the numeric field identifiers used in field updates and the value types that a scan
 * field can hold. Pattern fields come in groups of four per timeframe (name, direction, strength,
 * date), and each group starts 4 above the previous one. So 1M starts at 100, 60M at 116 and daily
 * at 120, and enuTodayChangePct at 124 follows the last group.
 */
using System;
using System.Linq;

namespace TELDAREL
{
    #region Data Types
    public enum enuFieldId : short
    {
        //from 1 to 99 are price fields in typical order.
        enuAsk = 1,
        enuBid = 4,
        enuChange = 15,
        enuChangePct = 16,
        enuClose = 17,
        enuHigh = 34,
        enuLast = 35,
        enuLow = 36,
        enuName = 42,
        enuOpen = 46,
        enuPrevClose = 75,
        enuSymbol = 97,
        enuTradeTime = 98,
        enuVolume = 99,

        //from 100 to 199 are scan fields
        enuPatName1M = 100,
        enuPatDir1M = 101,
        enuPatStr1M = 102,
        enuPatDate1M = 103,

        enuPatName5M = 104,
        enuPatDir5M = 105,
        enuPatStr5M = 106,
        enuPatDate5M = 107,

        enuPatName15M = 108,
        enuPatDir15M = 109,
        enuPatStr15M = 110,
        enuPatDate15M = 111,

        enuPatName30M = 112,
        enuPatDir30M = 113,
        enuPatStr30M = 114,
        enuPatDate30M = 115,

        enuPatName60M = 116,
        enuPatDir60M = 117,
        enuPatStr60M = 118,
        enuPatDate60M = 119,

        enuPatNameDaily = 120,
        enuPatDirDaily = 121,
        enuPatStrDaily = 122,
        enuPatDateDaily = 123,

        enuTodayChangePct = 124
    }

    public enum enuScanDataType
    {
        /// <summary>
        /// No member has the value 0, so an unset enuScanDataType (default 0) matches neither
        /// Unknown nor any type.
        /// </summary>
        Unknown = -1,
        Bit = 1,
        Byte = 2,
        Boolean = 3,
        Int16 = 4,
        Int32 = 5,
        Int64 = 6,
        Float = 7,
        Double = 8,
        Decimal = 9,
        String = 10,
        DateTime = 11,
    }
    #endregion
}
