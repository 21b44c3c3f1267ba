using System;
using System.Text;
using CommonLib.Checksum;
using Xunit;

namespace CommonLib.Tests
{
    public class FileFormatTests
    {
        private static byte[] Lines(params string[] lines) => Encoding.ASCII.GetBytes(string.Join("\r\n", lines) + "\r\n");

        [Fact]
        public void IntelHex_ReadsRecordsIntoOneImage()
        {
            var hex = new FileFormatIntelHex(Lines(
                ":020000040001F9",        // extended linear address 0x0001xxxx
                ":0400100041424344E2",    // "ABCD" at 0x10010
                ":020000021001EB",        // extended segment address 0x1001 -> base 0x10010
                ":020006000102F5",        // 01 02 at 0x10016
                ":0400000500010010E6",    // start linear address: not data
                ":00000001FF",            // end of file
                ":0100200009D6"));        // after the end: ignored
            Assert.Equal(new byte[] { 0x41, 0x42, 0x43, 0x44, 0xFF, 0xFF, 0x01, 0x02 }, hex.BinaryData);
            Assert.Empty(new FileFormatIntelHex(Lines(":00000001FF")).BinaryData);
        }

        [Theory]
        [InlineData(":0400100041424344E3")]   // wrong checksum
        [InlineData(":0500100041424344E2")]   // count says 5 bytes, 4 given
        [InlineData("0400100041424344E2")]    // no colon
        [InlineData(":04001000414243ZZE2")]   // not hex
        public void IntelHex_BadRecordThrows(string line)
        {
            Assert.Throws<FormatException>(() => new FileFormatIntelHex(Lines(line)));
        }

        [Fact]
        public void S19_ReadsDataRecordsIntoBlocksOfFollowingAddresses()
        {
            var s19 = new FileFormatMotorolaS19Blocks(Lines(
                "S00600004844521B",       // header "HDR"
                "S1050100414276",         // "AB" at 0x0100
                "S1050102434470",         // "CD" at 0x0102: same block
                "S2060120000102D5",       // 01 02 at 0x012000: new block
                "S306800000000772",       // 07 at 0x80000000: new block
                "S5030003F9",             // record count
                "S9030100FB"));           // start address
            Assert.Equal(3, s19.Blocks.Count);
            Assert.Equal(Encoding.ASCII.GetBytes("ABCD"), s19.Blocks[0].Data.ToArray());
            Assert.Equal(new byte[] { 1, 2 }, s19.Blocks[1].Data.ToArray());
            Assert.Equal(new byte[] { 7 }, s19.Blocks[2].Data.ToArray());
        }

        [Theory]
        [InlineData("S1050100414277")]   // wrong checksum
        [InlineData("S1060100414276")]   // count says 6 bytes, 5 given
        [InlineData("X1050100414276")]   // not an S-record
        public void S19_BadRecordThrows(string line)
        {
            Assert.Throws<FormatException>(() => new FileFormatMotorolaS19Blocks(Lines(line)));
        }

        [Fact]
        public void Crc32_IsTheStandardCrcOfTheGivenLength()
        {
            var data = Encoding.ASCII.GetBytes("123456789");
            Assert.Equal(0xCBF43926u, new CRC_32().Compute(data, (uint)data.Length));
            Assert.Equal(new CRC_32().Compute(Encoding.ASCII.GetBytes("1234"), 4), new CRC_32().Compute(data, 4));
            Assert.Equal(0u, new CRC_32().Compute(data, 0));
        }
    }
}
