/*
 * Builds logger frames in the header and data formats, plus an ini file with three channel
 * sections. Parallel runs are disabled for the whole assembly because the tests share static
 * state: GprsFrm.INIPath, GprsFrm.ds, count, id and the seller cache file.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using Xunit;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace GPRS.Tests
{
    /// <summary>Builds the data logger's frames and a test config.ini.</summary>
    static class Frames
    {
        public static byte[] Header(int records, params byte[] snAndG)
        {
            // The layout is 'H', then the record count as four big-endian bytes, then the number
            // of pairs, then the pairs. For example, 70000 gives 0x00, 0x01, 0x11, 0x70.
            List<byte> b = new List<byte> { (byte)'H', (byte)(records >> 24), (byte)(records >> 16), (byte)(records >> 8), (byte)records, (byte)(snAndG.Length / 2) };
            b.AddRange(snAndG);
            return b.ToArray();
        }

        /// <summary>Appends the CRC-32 of the body, little-endian.</summary>
        public static byte[] WithCrc(params byte[] body)
        {
            return body.Concat(BitConverter.GetBytes(Com.CRC.GetCRC32(body, body.Length))).ToArray();
        }

        public static string Ini()
        {
            string path = Path.Combine(Path.GetTempPath(), "gprs-test-" + Guid.NewGuid().ToString("N") + ".ini");
            // Section [3] has an empty JZNUM, and section [4] has two value/label pairs, J1/Z1 and
            // J2/Z2, which the calibration tests use.
            File.WriteAllText(path,
                "[1]\nNAME=温度\nAD=AD*0.1\nDANWEI=℃\nJZNUM=0\nDATALOGN=2\n" +
                "[3]\nNAME=气压\nAD=AD/100\nDANWEI=\nJZNUM=\nDATALOGN=4\n" +
                "[4]\nNAME=水位\nAD=AD\nDANWEI=\nJZNUM=2\nDATALOGN=2\nJ1=1\nZ1=低\nJ2=2\nZ2=高\n");
            return path;
        }
    }
}
