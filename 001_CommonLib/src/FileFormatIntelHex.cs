/*
 * Parses Intel HEX text into one flat byte image. ParseRecord checks and decodes each line, and
 * type 02 and 04 records set a base address that is added to later data offsets. Data records are
 * collected with their full addresses while the lowest start and highest end are tracked. The
 * image then spans start to end, is filled with FF, and has each record copied in.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Text;

namespace CommonLib
{
    /// <summary>
    /// An Intel HEX file read from its bytes. BinaryData is the memory image from the lowest to the
    /// highest address written, with the gaps between records filled with FF (erased flash).
    /// </summary>
    public class FileFormatIntelHex
    {
        public byte[] BinaryData { get; private set; }

        public FileFormatIntelHex(byte[] fileBytes)
        {
            var records = new List<KeyValuePair<UInt32, byte[]>>();
            // first starts at the maximum so that any record lowers it; end is one past the last
            // byte written.
            UInt32 first = UInt32.MaxValue, end = 0;
            UInt32 baseAddress = 0;
            // Splitting on both CR and LF with empty entries removed accepts CRLF, LF or CR
            // endings and blank lines.
            string[] lines = Encoding.ASCII.GetString(fileBytes).Split(new[] { '\r', '\n' }, StringSplitOptions.RemoveEmptyEntries);
            foreach (string text in lines)
            {
                string line = text.Trim();
                if (line.Length == 0) continue;
                byte[] record = ParseRecord(line);
                int count = record[0];
                UInt32 offset = (UInt32)((record[1] << 8) | record[2]);
                byte type = record[3];
                if (type == 0x00)
                {
                    var data = new byte[count];
                    Array.Copy(record, 4, data, 0, count);
                    records.Add(new KeyValuePair<UInt32, byte[]>(baseAddress + offset, data));
                    first = Math.Min(first, baseAddress + offset);
                    end = Math.Max(end, baseAddress + offset + (UInt32)count);
                }
                else if (type == 0x01)
                {
                    // Type 01 ends the file, so later lines are not read, even valid data.
                    break;
                }
                else if (type == 0x02)
                {
                    // Example: segment 0x1001 gives base 0x10010, so a data offset of 0x0006 lands
                    // at 0x10016.
                    baseAddress = (UInt32)((record[4] << 8) | record[5]) << 4;
                }
                else if (type == 0x04)
                {
                    baseAddress = (UInt32)((record[4] << 8) | record[5]) << 16;
                }
                // 03 and 05 give a start address, which is not part of the image.
            }

            // With no data records, first is still UInt32.MaxValue, so the size is forced to 0
            // instead of using end - first.
            BinaryData = new byte[records.Count == 0 ? 0 : end - first];
            for (int i = 0; i < BinaryData.Length; i++) BinaryData[i] = 0xFF;
            // Records are copied in file order, so a later record overwrites bytes an earlier one
            // wrote at the same address.
            foreach (var data in records) data.Value.CopyTo(BinaryData, data.Key - first);
        }

        /// <summary>The bytes of one ":LLAAAATT...CC" line, after its length and checksum are checked.</summary>
        private static byte[] ParseRecord(string line)
        {
            // The shortest record is ':' plus ten digits (count, two address bytes, type,
            // checksum), so a valid line has odd length and at least 11 characters.
            if (line[0] != ':' || line.Length < 11 || line.Length % 2 == 0)
                throw new FormatException("Intel HEX: bad record \"" + line + "\"");
            var record = new byte[(line.Length - 1) / 2];
            byte sum = 0;
            for (int i = 0; i < record.Length; i++)
            {
                if (!byte.TryParse(line.Substring(1 + 2 * i, 2), NumberStyles.HexNumber, CultureInfo.InvariantCulture, out record[i]))
                    throw new FormatException("Intel HEX: bad digits in \"" + line + "\"");
                sum += record[i];
            }
            // The data bytes plus count, two address bytes, type and checksum make count + 5
            // bytes.
            if (record.Length != record[0] + 5)
                throw new FormatException("Intel HEX: bad length in \"" + line + "\"");
            // All bytes, checksum included, must add to 0 in a byte; for example 00 00 00 01 FF
            // sums to 0x100, which wraps to 0.
            if (sum != 0)
                throw new FormatException("Intel HEX: bad checksum in \"" + line + "\"");
            return record;
        }
    }
}
