/*
 * Describes typed data columns for scans and defines the common result base used by service
 * responses. ScanDataColumn keeps its type as an enuScanDataType, and two static methods translate
 * between that enum and .NET Type values. Both throw ArgumentOutOfRangeException for anything
 * outside their lists. TELDARELResult carries a success flag and an optional FaultException, and
 * result classes such as CheckOpenPositionsResult and VoteLineResult derive from it.
 */
using System;
using System.Runtime.Serialization;
using System.ServiceModel;
using System.Xml.Serialization;
using VTUtility100;
using DravoNo;

namespace TELDAREL
{
    [DataContract()]
    public class ScanDataColumn
    {
        [DataMember()]
        public enuScanDataType Type;

        [DataMember()]
        public Int16 Id;

        [DataMember()]
        public string Name;

        [DataMember()]
        public string Description;

        [DataMember()]
        public string Category;

        [DataMember()]
        public Int16 DisplayOrder;

        [DataMember()]
        public Int16 DisplayWidth;

        /// <summary>
        /// Field and Intraday have no DataMember attribute, so the DataContractSerializer leaves
        /// them out and a received column has them at their defaults.
        /// </summary>
        public string Field;

        public bool Intraday;

        /// <summary>
        /// Computed from Type on every read, so it always follows the current enum value; an
        /// unmapped value throws instead of returning null.
        /// </summary>
        public Type SystemType
        {
            get
            {
                return ScanDataTypeToSystemType(this.Type);
            }
        }

        public static Type ScanDataTypeToSystemType(enuScanDataType scanType)
        {
            switch (scanType)
            {
                // Bit and Boolean both map to bool, while the reverse mapping turns bool into
                // Boolean, so a Bit column comes back as Boolean after a round trip.
                case enuScanDataType.Bit:               return typeof(bool);
                case enuScanDataType.Byte:              return typeof(byte);
                case enuScanDataType.Boolean:           return typeof(bool);
                case enuScanDataType.Int16:             return typeof(Int16);
                case enuScanDataType.Int32:             return typeof(Int32);
                case enuScanDataType.Int64:             return typeof(Int64);
                case enuScanDataType.Float:             return typeof(float);
                case enuScanDataType.Double:            return typeof(double);
                case enuScanDataType.Decimal:           return typeof(decimal);
                case enuScanDataType.String:            return typeof(string);
                case enuScanDataType.DateTime:          return typeof(DateTime);
                default:                                throw new ArgumentOutOfRangeException("ScanDataType not recognized: " + scanType);
            };
        }

        /// <summary>
        /// Checks the types in a fixed order and returns on the first match; for example
        /// typeof(Int32) yields Int32 and typeof(float) yields Float.
        /// </summary>
        public static enuScanDataType SystemTypeToScanDataType(Type systemType)
        {
            if (systemType == typeof(double))           return enuScanDataType.Double;
            else if (systemType == typeof(float))       return enuScanDataType.Float;
            else if (systemType == typeof(decimal))     return enuScanDataType.Decimal;
            else if (systemType == typeof(Int16))       return enuScanDataType.Int16;
            else if (systemType == typeof(Int32))       return enuScanDataType.Int32;
            else if (systemType == typeof(Int64))       return enuScanDataType.Int64;
            else if (systemType == typeof(string))      return enuScanDataType.String;
            else if (systemType == typeof(byte))        return enuScanDataType.Byte;
            else if (systemType == typeof(bool))        return enuScanDataType.Boolean;
            else if (systemType == typeof(DateTime))    return enuScanDataType.DateTime;
            // Reached for any type not listed above, such as uint or char.
            throw new ArgumentOutOfRangeException("System Type not recognized: " + systemType.ToString());
        }

    }
}

namespace TELDAREL
{
    /// <summary>
    /// Base class for service responses.
    /// </summary>
    [DataContract()]
    public class TELDARELResult
    {
        [DataMember()]
        public bool Succeeded;

        [DataMember()]
        public FaultException Exception;

        /// <summary>
        /// A default instance reports failure with no fault until Succeeded is set, so a response
        /// that is built but never marked reads as failed.
        /// </summary>
        public TELDARELResult()
        {
            try
            {
                Succeeded = false;
                Exception = null;
            }
            catch (Exception ex)
            {
                modOTError.LogError(ex, ex.GetHashCode(), ex.Message, ex.StackTrace, true);
            }
        }

        public TELDARELResult(bool bSucceeded, FaultException oException)
        {
            try
            {
                Succeeded = bSucceeded;
                Exception = oException;
            }
            catch (Exception ex)
            {
                modOTError.LogError(ex, ex.GetHashCode(), ex.Message, ex.StackTrace, true);
            }
        }
    }
}
