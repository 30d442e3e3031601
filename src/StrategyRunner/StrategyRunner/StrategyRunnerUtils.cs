/*
 * Computes a table-driven checksum of a file's bytes and returns it as lowercase hex text.
 * CalculateCRC32 opens the file, reads the first block of up to 4096 bytes and fills a 256-entry
 * lookup table from the polynomial. It then hands the stream and the running value to
 * CalculateCRCHashValue, which folds in each block and reads the next until Read returns 0.
 */
using System;
using System.Collections.Concurrent;
using System.IO;
using System.ServiceModel;
using System.ServiceModel.Channels;
using System.Timers;
using System.Xml.Serialization;

namespace StrategyRunner
{
    public class StrategyRunnerUtils
    {
        public static string CalculateCRC32(string file)
        {
            try
            {
                # region "Declarations"
                // A missing or locked file throws here, and the outer catch logs the error and
                // returns an empty string.
                FileStream stream = new FileStream(file, FileMode.Open, FileAccess.Read, FileShare.Read, 8192);
                // The running value starts with all 32 low bits set.
                long result = 0xFFFFFFFF;
                byte[] buffer = new byte[4096 + 1];
                //ReadBufferSize = The size, in bytes, of the buffer. 
                //This value must be greater than zero. 
                int readSize = 4096;

                //Returns: The total number of bytes read into the buffer.
                int cnt = stream.Read(buffer, 0, readSize);

                long[] crcTable = new long[256 + 1];
                //CRC32 polynomial  
                uint polynomial = 0xedb88320;
                long crc = 0;
                long tempVar = 0;
                # endregion

                try
                {
                    //calc crc table
                    crc = CreateCRC32Table(crcTable, polynomial, crc);

                    return CalculateCRCHashValue(stream, ref result, buffer, readSize, ref cnt, crcTable, ref tempVar);
                }

                catch (Exception ex)
                {
                    // A failure after the file opens returns the exception's message text in place
                    // of a checksum.
                    return ex.Message;
                }
                finally
                {
                    stream.Dispose();
                }
            }

            catch (Exception ex)
            {
                DravoNo.modOTError.LogError(ex, ex.GetHashCode(), ex.Message, ex.StackTrace, true);
                string sEmpty = "";
                return sEmpty;
            }
        }

        private static string CalculateCRCHashValue(FileStream stream, ref long result, byte[] buffer, int readSize, ref int cnt, long[] crcTable, ref long tempVar)
        {
            while (cnt > 0)
            {
                for (int i = 0; i < cnt; i++)
                {
                    // The byte is XORed with the low byte of the running value, so the table index
                    // stays within 0..255. The next line shifts the value right by 8 within 32
                    // bits: 0x12345678 becomes 0x12345600/256 = 0x123456.
                    tempVar = (result & 0xFF) ^ buffer[i];
                    //result >> 8

                    result = ((result & 0xFFFFFF00) / 256) & 0xFFFFFF;
                    result = result ^ crcTable[tempVar];
                }

                cnt = stream.Read(buffer, 0, readSize);

            }
            // x2 sets only a minimum of two digits, so a value of 0xABC gives "abc" with no
            // padding to eight digits.
            return result.ToString("x2");
        }

        private static long CreateCRC32Table(long[] crcTable, uint polynomial, long crc)
        {
            // Each entry is its index shifted right eight times, with the polynomial XORed in
            // whenever the bit shifted out is 1, so entry 0 stays 0.
            for (int i = 0; i <= 255; i++)
            {
                crc = i;
                for (int j = 8; j >= 1; j += -1)
                {
                    if ((crc & 1) == 1)
                    {
                        //crc >> 1
                        crc = ((crc & 0xFFFFFFFE) / 2) & 0x7FFFFFFF;
                        crc = (crc ^ polynomial);
                    }
                    else
                    {
                        //crc >> 1
                        crc = ((crc & 0xFFFFFFFE) / 2) & 0x7FFFFFFF;
                    }
                }
                crcTable[i] = crc;
            }
            return crc;
        }
    }
}
