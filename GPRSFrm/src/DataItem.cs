/*
 * Wraps one received byte frame and decodes it on demand. The constructor caches the command byte
 * (byte 0), SCount (byte 5) and the frame length. Callers then use the accessor that matches the
 * frame kind: IsH/IsE test the command, GetRecords reads bytes 1–4, GetAG reads byte pairs from
 * offset 6, and GetDataList parses timestamped records. IsCRC checks the trailing four bytes
 * against a CRC32 of everything before them.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;

namespace GPRSFrm
{
    public class DataItem
    {
        private byte Cmd;
        private byte[] Bytes;
        private int Length;

        public int SCount { get; set; }
        /// <summary>
        /// Offset just past the command byte, the four bytes read by GetRecords and the SCount
        /// byte; only GetAG uses it.
        /// </summary>
        private int StartIndx = 6;

        public string ByteToHexString { get { return ByteToHexStr(Bytes); } }

        private string ByteToHexStr(byte[] Bytes)
        {
            StringBuilder s = new StringBuilder();
            foreach (byte b in Bytes)
            {
                // Each byte becomes two uppercase hex digits plus a space, so the result ends with
                // a trailing space.
                s.Append(b.ToString("X2") + " ");
            }
            return s.ToString();
        }

        /// <summary>
        /// Frames shorter than six bytes throw here, because byte 5 is read unconditionally.
        /// </summary>
        public DataItem(byte[] _DataByte)
        {
            Bytes = _DataByte;
            Cmd = Bytes[0];
            SCount = Bytes[5];
            Length = Bytes.Length;
        }

        public List<string[]> GetDataList(int chc, int[] DATALOGNArr)
        {
            List<string[]> BackList = new List<string[]>();

            int StrIndx = 0;

            // Each record is a 4-byte timestamp followed by one field per entry in DATALOGNArr;
            // the sum covers the whole array, even when chc is smaller.
            int RecordLen = 4; 
            foreach (int i in DATALOGNArr)
            {
                RecordLen += i;
            }

            // The last four bytes are left out, matching the CRC that IsCRC reads, and any partial
            // record is dropped. For example, widths {2,4} give RecordLen 10, so a 34-byte frame
            // yields 3 records.
            int TotalCont = (Length - 4) / RecordLen;
            int ValueIndx = 0;

            for (int thisCount = 0; thisCount < TotalCont; thisCount++)
            {
                ValueIndx = StrIndx + 4;
                string[] record = new string[chc + 1];
                // The high nibble holds the year offset from 2017 and the low nibble holds the
                // month, so 0x35 gives year 2020, month 5.
                UInt16 year = (UInt16)((Bytes[StrIndx] >> 4) + 2017);
                UInt16 month = (UInt16)(Bytes[StrIndx] & 0x0F);
                int day = Bytes[StrIndx + 1];
                int hour = Bytes[StrIndx + 2];
                int min = Bytes[StrIndx + 3];

                StringBuilder s = new StringBuilder();
                s.Append(year).Append("-").Append(month).Append("-").Append(day);
                s.Append(" ").Append(hour).Append(":").Append(min);

                record[0] = s.ToString();
                for (int num = 0; num < chc; num++)
                {
                    // Widths other than 2 or 4 leave the cell null and do not advance ValueIndx.
                    switch (DATALOGNArr[num])
                    {
                        case 2:

                            // The value is big-endian, so 0x01 0x02 gives 258; the all-ones value
                            // 65535 is reported as -1.
                            UInt32 wvalue = (UInt32)(Bytes[ValueIndx] * 256 + Bytes[ValueIndx + 1]);
                            if (wvalue == 65535)
                                record[num + 1] = -1 + "";
                            else
                                record[num + 1] = wvalue + "";
                            ValueIndx += 2;
                            break;
                        case 4:
                            // An Int64 is used so that a big-endian 32-bit value with the top bit
                            // set stays positive.
                            Int64 value = 0;
                            Int64 dvalue = 0;
                            value = (Int64)((UInt64)Bytes[ValueIndx] << 24); dvalue |= value;
                            value = (Int64)((UInt64)Bytes[ValueIndx + 1] << 16); dvalue |= value;
                            value = (Int64)((UInt64)Bytes[ValueIndx + 2] << 8); dvalue |= value;
                            value = Bytes[ValueIndx + 3]; dvalue |= value;

                            record[num + 1] = dvalue + "";
                            ValueIndx += 4;
                            break;
                    }
                }
                BackList.Add(record);
                StrIndx += RecordLen;
            }
            return BackList;
        }

        public bool IsH()
        {
            bool flag = false;
            if (Bytes != null)
            {
                try
                {
                    if (Cmd == (byte)'H')
                    {
                        flag = true;
                    }
                }
                catch { }
            }
            return flag;
        }

        public bool IsE()
        {

            bool flag = false;
            if (Bytes != null)
            {
                try
                {
                    if (Cmd == (byte)'E')
                    {
                        // The whole frame, including the command byte, must decode with the system
                        // default encoding to exactly "Erasechip".
                        string content = Encoding.Default.GetString(Bytes);
                        if (content.Equals("Erasechip"))
                        {
                            flag = true;
                        }
                    }
                }
                catch { }
            }
            return flag;
        }

        public long GetRecords()
        {
            long value = 0;//0x 00 00 00 00

            long dvalue = 0;
            // Builds a big-endian unsigned 32-bit count from bytes 1–4.
            value = (Int64)((UInt64)Bytes[1] << 24); dvalue |= value;
            value = (Int64)((UInt64)Bytes[2] << 16); dvalue |= value;
            value = (Int64)((UInt64)Bytes[3] << 8); dvalue |= value;
            value = Bytes[4]; dvalue |= value;

            return dvalue;
        }

        public string[] GetAG()
        {
            // An odd trailing byte is ignored; a 10-byte frame gives (10-6)/2 = 2 pairs. Trailing
            // CRC bytes are not excluded.
            int agcount = (Bytes.Length - StartIndx) / 2;
            string[] backValue = new string[agcount];
            int indx = StartIndx;
            for (int i = 0; i < agcount; i++)
            {
                int value1 = Bytes[indx];
                int value2 = Bytes[indx + 1];
                backValue[i] = value1 + "," + value2;
                indx += 2;
            }

            return backValue;
        }

        public bool IsCRC()
        {
            UInt32 crcv = Com.CRC.GetCRC32(Bytes, Length - 4);
            int index = Length - 4;
            byte[] buff = new byte[] { Bytes[index], Bytes[index + 1], Bytes[index + 2], Bytes[index + 3] };
            // BitConverter reads in machine byte order, which is little-endian on typical Windows
            // hardware.
            UInt32 crc = BitConverter.ToUInt32(buff, 0);
            if (crcv == crc)
            {
                return true;
            }
            else
            {
                return false;
            }
        }
    }
}
