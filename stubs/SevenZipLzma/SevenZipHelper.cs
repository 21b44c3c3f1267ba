// Stand-in for the outside helper SevenZip.Compression.LZMA.SevenZipHelper, with only the two
// members that CryptEngine.vb calls. It writes and reads the usual .lzma stream form (5 bytes of
// coder properties, the uncompressed size as a little-endian Int64, then the LZMA data); the
// LZMA coding itself is done by the SharpCompress package. It keeps no state, so it is thread-safe.
using System;
using System.IO;
using SharpCompress.Compressors.LZMA;

namespace SevenZip.Compression.LZMA
{
    public static class SevenZipHelper
    {
        private const int PropertiesSize = 5;
        private const int HeaderSize = PropertiesSize + 8;

        public static byte[] Compress(byte[] inputBytes)
        {
            var body = new MemoryStream();
            byte[] properties;
            using (var encoder = new LzmaStream(new LzmaEncoderProperties(), false, body))
            {
                encoder.Write(inputBytes, 0, inputBytes.Length);
                properties = encoder.Properties;
            }
            var output = new MemoryStream();
            output.Write(properties, 0, PropertiesSize);
            output.Write(BitConverter.GetBytes((long)inputBytes.Length), 0, 8);
            var data = body.ToArray();
            output.Write(data, 0, data.Length);
            return output.ToArray();
        }

        public static byte[] Decompress(byte[] inputBytes)
        {
            var properties = new byte[PropertiesSize];
            Array.Copy(inputBytes, properties, PropertiesSize);
            // -1 is an unknown size: the data then end with the end marker.
            long outSize = BitConverter.ToInt64(inputBytes, PropertiesSize);
            if (outSize == 0) return new byte[0];
            var input = new MemoryStream(inputBytes, HeaderSize, inputBytes.Length - HeaderSize);
            var output = new MemoryStream();
            using (var decoder = new LzmaStream(properties, input, input.Length, outSize))
            {
                decoder.CopyTo(output);
            }
            if (outSize > 0 && output.Length != outSize) throw new InvalidDataException("LZMA data truncated");
            return output.ToArray();
        }
    }
}
