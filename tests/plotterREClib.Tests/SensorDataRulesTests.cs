/*
 * Tests the rules of SensorData.CommInfo and its collections: axis ranges, decimals taken from
 * precision, and the text tables that ToString produces.
 */
using Xunit;

namespace plotterREClib.Tests
{
    public class SensorDataRulesTests
    {
        static SensorData.CommInfo Info(string axis = null, float precision = 0) =>
            new SensorData.CommInfo { axis = axis, precision = precision };

        [Fact]
        public void StandardRange_KnowsYAndY1ToY3_InAnyCase()
        {
            // Y maps to 0..1000 and y3 shows that case does not matter; an unknown or empty axis
            // falls back to -1..1.
            Assert.Equal((0.0, 1000.0), (Info("Y").GetStandardRangeForAxis().Min, Info("Y").GetStandardRangeForAxis().Max));
            Assert.Equal(100.0, Info("y3").GetStandardRangeForAxis().Max);
            Assert.Equal((-1.0, 1.0), (Info("rpm").GetStandardRangeForAxis().Min, Info("rpm").GetStandardRangeForAxis().Max));
            Assert.Equal(-1.0, Info("").GetStandardRangeForAxis().Min);
        }

        [Fact]
        public void DecimalPlaces_FollowThePrecisionThresholds()
        {
            // Decimals step with precision: 1 gives 0, 0.1 gives 1 and 0.005 needs 3, while
            // precision 0 falls back to 2.
            Assert.Equal(0, Info(precision: 1f).GetDecimalPlacesFromPrecision());
            Assert.Equal(1, Info(precision: 0.1f).GetDecimalPlacesFromPrecision());
            Assert.Equal(2, Info(precision: 0.01f).GetDecimalPlacesFromPrecision());
            Assert.Equal(3, Info(precision: 0.005f).GetDecimalPlacesFromPrecision());
            Assert.Equal(4, Info(precision: 0.0001f).GetDecimalPlacesFromPrecision());
            Assert.Equal(2, Info(precision: 0f).GetDecimalPlacesFromPrecision());
        }

        [Fact]
        public void Tables_ListEveryEntryInFixedColumns()
        {
            var infos = new SensorData.CommInfoCollection
            {
                new SensorData.CommInfo { id = 1234, name = "Giri", precision = 0.1f, legend = "RPM" },
                new SensorData.CommInfo { id = -5, name = "Lambda", precision = 0.0001f },
            };
            // Each row is id;name;precision;legend. The id takes three characters, so 1234 shows
            // as 234 and -5 as " -5"; the name is padded to six characters and the precision is
            // right-aligned in twelve.
            Assert.Equal("234;Giri  ;         0.1;RPM\r\n -5;Lambda;           0;\r\n".Replace("\r\n", System.Environment.NewLine), infos.ToString());
            // An empty collection gives an empty string, not a blank line.
            Assert.Equal(string.Empty, new SensorData.CommInfoCollection().ToString());

            var values = new SensorData.CommValueCollection { new SensorData.CommValue { id = 3, name = "temp", value = 1.5f }, new SensorData.CommValue { id = 4, value = 2 } };
            // Value rows are name,id,value, with <null> written for a missing name.
            Assert.Equal("temp,3,1.5" + System.Environment.NewLine + "<null>,4,2" + System.Environment.NewLine, values.ToString());
            Assert.Equal(1.5f, values.GetValueById(3));
            // An unknown id gives 0 instead of throwing.
            Assert.Equal(0f, values.GetValueById(9));
        }
    }
}
