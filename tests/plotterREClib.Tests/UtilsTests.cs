/*
 * Checks two Utils helpers: GetRandomVisibleColor must give light, non-grey colours with a rare
 * fallback, and CreateConfigFile must write an empty JSON object.
 */
using System.IO;
using Xunit;

namespace plotterREClib.Tests
{
    public class UtilsTests
    {
        [Fact]
        public void GetRandomVisibleColor_IsBrightAndColouredAndHardlyEverTheFallback()
        {
            int fallbacks = 0;
            for (int i = 0; i < 200; i++)
            {
                var c = Utils.GetRandomVisibleColor();
                // (50,50,0) is counted as the fallback colour and skipped from the other checks.
                if (c.R == 50 && c.G == 50 && c.B == 0) { fallbacks++; continue; }
                // Rec. 601 luma, scaled to 0–1, must be at least 0.5.
                Assert.InRange((0.299 * c.R + 0.587 * c.G + 0.114 * c.B) / 255.0, 0.5, 1.0);
                // A channel spread of at least 30 rules out near-greys; for example, (200,200,190)
                // has a spread of 10 and fails.
                Assert.True(System.Math.Max(c.R, System.Math.Max(c.G, c.B)) - System.Math.Min(c.R, System.Math.Min(c.G, c.B)) >= 30);
            }
            // At most 10 of 200 draws, or 5%, may fall back.
            Assert.InRange(fallbacks, 0, 10);
        }

        [Fact]
        public void CreateConfigFile_WritesAnEmptyJsonObjectOverAnOldFile()
        {
            string path = Path.Combine(Path.GetTempPath(), "plotterREClib_config_test.json");
            File.WriteAllText(path, "old content that is not json");
            Utils.CreateConfigFile(path);
            Assert.Empty(Newtonsoft.Json.Linq.JObject.Parse(File.ReadAllText(path)));
            File.Delete(path);
            // This path lies under a file, so no folder can exist there; the test passes only if
            // no exception escapes.
            Utils.CreateConfigFile(Path.Combine(path, "missing", "folder.json"));
        }
    }
}
