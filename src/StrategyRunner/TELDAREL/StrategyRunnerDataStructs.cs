/*
 * Holds the data-contract types that carry field updates to callback clients. Each DataFieldUpdate
 * pairs a field id with an untyped value, and SymbolDataFieldUpdates groups them per symbol.
 * ScanDataField is a plain holder with no contract attributes, and SymbolListInfo describes a
 * named list.
 */
using System;
using System.Collections.Generic;
using System.Runtime.Serialization;
using System.Xml.Serialization;

using TELDAREL;
using DravoNo;

namespace TELDAREL
{
    [DataContract]
    public class DataFieldUpdate
    {
        [DataMember]
        public enuFieldId Id;

        /// <summary>
        /// Value is typed as Object, so the serializer must know the runtime type it holds, or
        /// sending the update fails.
        /// </summary>
        [DataMember]
        public Object Value;

        public DataFieldUpdate(enuFieldId id, Object value)
        {
            Id = id;
            Value = value;
        }
    }

    [DataContract]
    public class SymbolDataFieldUpdates
    {
        [DataMember]
        public SymbolInfo Symbol;

        [DataMember]
        public List<DataFieldUpdate> FieldUpdates;

        public SymbolDataFieldUpdates(SymbolInfo symbol, int capacity)
        {
            Symbol = symbol;

            // The list starts empty: capacity only presizes it, and a negative capacity throws.
            FieldUpdates = new List<DataFieldUpdate>(capacity);
        }
    }

    public class ScanDataField
    {
        public ScanDataField(Type type, string name, short id, Object value)
        {
            Type = type;
            Name = name;
            Id = id;
            Value = value;
        }

        public System.Type Type { get; set; }
        public string Name { get; set; }
        public short Id { get; set; }
        public Object Value { get; set; }
    }

    [DataContract]
    public class SymbolListInfo
    {
        [DataMember]
        public string Name;
        [DataMember]
        public long Id;
        [DataMember]
        public string DataXML;

        /// <summary>
        /// DataXML is not set here and stays null until it is assigned.
        /// </summary>
        public SymbolListInfo(long id, string name)
        {
            try
            {
                Id = id;
                Name = name;
            }
            catch (Exception ex)
            {
                modOTError.LogError(ex, ex.GetHashCode(), ex.Message, ex.StackTrace, true);
            }
        }
    }
}
