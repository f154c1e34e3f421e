using System;

namespace Com {
    /// <summary>
    /// CRC-32 (IEEE 802.3, reflected polynomial 0xEDB88320) as the data logger appends it to its frames.
    /// </summary>
    public static class CRC {
        private static readonly UInt32[] table = CreateTable();

        private static UInt32[] CreateTable() {
            UInt32[] t = new UInt32[256];
            for (UInt32 n = 0; n < 256; n++) {
                UInt32 c = n;
                for (int k = 0; k < 8; k++) {
                    c = (c & 1) != 0 ? 0xEDB88320 ^ (c >> 1) : c >> 1;
                }
                t[n] = c;
            }
            return t;
        }

        /// <summary>
        /// CRC-32 over the first length bytes.
        /// </summary>
        public static UInt32 GetCRC32(byte[] bytes, int length) {
            UInt32 crc = 0xFFFFFFFF;
            for (int i = 0; i < length; i++) {
                crc = table[(crc ^ bytes[i]) & 0xFF] ^ (crc >> 8);
            }
            return crc ^ 0xFFFFFFFF;
        }
    }
}
