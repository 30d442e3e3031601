using System;
using System.IO;
using DravoNo;
using VTUtility100;

namespace EvveRen
{
    /// <summary>
    /// Where the brokerage's database files are, and the binary (IMAGE) fields that hold saved
    /// trade plans and templates.
    /// </summary>
    public static class CDBUtils
    {
        /// <summary>The brokerage database: trade plans, fulcrums and the brokerage settings (its INI table).</summary>
        public static string BrokerageDBPath()
        {
            return modAppUtils.AppPath + @"\Brokerage.vtd";
        }

        /// <summary>The settings table of the program's database files.</summary>
        public static string INITableName()
        {
            return "INI";
        }

        /// <summary>The database file of a profile (the PROFILES folder beside the program).</summary>
        public static string ProfileDBPath(string sProfile)
        {
            return modAppUtils.AppPath + modGlobalConstants.PROFILE_DIR + @"\" + sProfile + modGlobalConstants.PROFILE_EXT;
        }

        /// <summary>The web settings file (help and service addresses), within the program's folder (AppPath).</summary>
        public static string WebINIPath()
        {
            return @"\Database\" + modGlobalConstants.WEBINI_FILE;
        }

        /// <summary>A reader over a binary field's bytes; Nothing when the field is empty.</summary>
        public static BinaryReader ReadBinaryData(dao.Field oField)
        {
            byte[] abData = oField.Value as byte[];
            if (abData == null || abData.Length == 0)
                return null;
            return new BinaryReader(new MemoryStream(abData));
        }

        /// <summary>
        /// Writes everything written to oStream into the field of the record being added or
        /// edited (DAO's AppendChunk: the first chunk after AddNew or Edit replaces the field).
        /// </summary>
        public static void AppendBinaryData(MemoryStream oStream, dao.Field oField)
        {
            oField.Value = oStream.ToArray();
        }
    }
}
