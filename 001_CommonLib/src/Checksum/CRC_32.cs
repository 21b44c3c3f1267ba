using System;

namespace CommonLib.Checksum
{
    /// <summary>The standard CRC-32 (reflected polynomial EDB88320, start and final XOR FFFFFFFF).</summary>
    public class CRC_32
    {
        private static readonly UInt32[] _table = BuildTable();

        private static UInt32[] BuildTable()
        {
            var table = new UInt32[256];
            for (UInt32 i = 0; i < 256; i++)
            {
                UInt32 c = i;
                for (int k = 0; k < 8; k++)
                    c = (c & 1) != 0 ? 0xEDB88320u ^ (c >> 1) : c >> 1;
                table[i] = c;
            }
            return table;
        }

        /// <summary>CRC of the first <paramref name="length"/> bytes of <paramref name="data"/>.</summary>
        public UInt32 Compute(byte[] data, UInt32 length)
        {
            UInt32 crc = 0xFFFFFFFF;
            for (UInt32 i = 0; i < length; i++)
                crc = _table[(crc ^ data[i]) & 0xFF] ^ (crc >> 8);
            return crc ^ 0xFFFFFFFF;
        }
    }
}
