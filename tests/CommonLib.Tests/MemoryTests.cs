/*
 * Tests lookup and cloning in MapCollection, and membership and cloning in RangeCollection.
 */
using CommonLib.Memory;
using Xunit;

namespace CommonLib.Tests
{
    public class MemoryTests
    {
        [Fact]
        public void MapCollection_FindByName_GivesFirstMatchOrNull()
        {
            var first = new Map("ram");
            var maps = new MapCollection { new Map("rom"), first, new Map("ram") };
            // FindByName returns the first of two equal names, matches case exactly, and gives
            // null when no map matches or the collection is empty.
            Assert.Same(first, maps.FindByName("ram"));
            Assert.Null(maps.FindByName("RAM"));
            Assert.Null(new MapCollection().FindByName("ram"));
        }

        [Fact]
        public void MapCollection_Clone_CopiesEveryMap()
        {
            var maps = new MapCollection { new Map("rom") };
            var copy = (MapCollection)maps.Clone();
            // Renaming the copy's map leaves the original's name, so Clone copies each Map instead
            // of sharing it.
            copy[0].Name = "changed";
            Assert.Equal("rom", maps[0].Name);
            Assert.Single(copy);
        }

        [Fact]
        public void RangeCollection_IsInRange_IncludesBothEnds()
        {
            var ranges = new RangeCollection { new Range(0x100, 0x1FF), new Range(0x400, 0x4FF) };
            // Both Start and End count as inside, and 0x200 falls in the gap between the two
            // ranges.
            Assert.True(ranges.IsInRange(0x100));
            Assert.True(ranges.IsInRange(0x4FF));
            Assert.False(ranges.IsInRange(0x200));
            Assert.False(new RangeCollection().IsInRange(0));
        }

        [Fact]
        public void RangeCollection_Clone_SharesNoRange()
        {
            var ranges = new RangeCollection { new Range(1, 2) };
            var copy = (RangeCollection)ranges.Clone();
            // Widening the copy's range to 1..10 puts 5 in the copy only, so the ranges are not
            // shared.
            copy[0].End = 10;
            Assert.False(ranges.IsInRange(5));
            Assert.True(copy.IsInRange(5));
        }
    }
}
