using System;
using System.Collections.Generic;
using System.Globalization;
using System.Text;

namespace CommonLib
{
    /// <summary>
    /// A Motorola S-record file (S19, S28, S37) read from its bytes into Blocks: each block holds
    /// the data of consecutive records whose addresses follow on, in the order of the file.
    /// </summary>
    public class FileFormatMotorolaS19Blocks
    {
        public class Block
        {
            public List<byte> Data { get; } = new List<byte>();
        }

        public List<Block> Blocks { get; } = new List<Block>();

        public FileFormatMotorolaS19Blocks(byte[] fileBytes)
        {
            UInt32 next = 0;
            Block block = null;
            string[] lines = Encoding.ASCII.GetString(fileBytes).Split(new[] { '\r', '\n' }, StringSplitOptions.RemoveEmptyEntries);
            foreach (string text in lines)
            {
                string line = text.Trim();
                if (line.Length == 0) continue;
                byte[] record = ParseRecord(line);
                // S1, S2 and S3 carry data after an address of 2, 3 and 4 bytes; S0 (header),
                // S5/S6 (record count) and S7/S8/S9 (start address) do not.
                char type = line[1];
                if (type < '1' || type > '3') continue;
                int addressSize = type - '0' + 1;
                UInt32 address = 0;
                for (int i = 0; i < addressSize; i++) address = (address << 8) | record[1 + i];
                if (block == null || address != next)
                {
                    block = new Block();
                    Blocks.Add(block);
                }
                int dataSize = record.Length - 2 - addressSize;
                for (int i = 0; i < dataSize; i++) block.Data.Add(record[1 + addressSize + i]);
                next = address + (UInt32)dataSize;
            }
        }

        /// <summary>The bytes after "Sn" of one line, after its count and checksum are checked.</summary>
        private static byte[] ParseRecord(string line)
        {
            if (line[0] != 'S' || line.Length < 10 || line.Length % 2 != 0 || !char.IsDigit(line[1]))
                throw new FormatException("S-record: bad record \"" + line + "\"");
            var record = new byte[(line.Length - 2) / 2];
            byte sum = 0;
            for (int i = 0; i < record.Length; i++)
            {
                if (!byte.TryParse(line.Substring(2 + 2 * i, 2), NumberStyles.HexNumber, CultureInfo.InvariantCulture, out record[i]))
                    throw new FormatException("S-record: bad digits in \"" + line + "\"");
                sum += record[i];
            }
            if (record.Length != record[0] + 1)
                throw new FormatException("S-record: bad length in \"" + line + "\"");
            if (sum != 0xFF)
                throw new FormatException("S-record: bad checksum in \"" + line + "\"");
            return record;
        }
    }
}
