/*
 * End-to-end checks of the tool's steps. Each test builds a Harness, starts the projector script
 * for one model and runs the steps in the tool's order. It then compares End.csv, the ini,
 * EEPROM.bin and the script's state. Error cases check the code on End.csv's second line, and one
 * test calls Module1's ini key reader directly.
 */
using System.IO;
using System.Linq;
using Xunit;

namespace LD_CALIB.Tests
{
    public class StepTests
    {
        [Fact]
        public void Steps_LV_AsTheToolRunsThem()
        {
            using (var h = new Harness())
            {
                h.StartProjector();
                // model.ini holds the revision that /DW writes, and the test checks for it at byte
                // 0x3EF of the projector memory at the end.
                File.WriteAllText(Path.Combine(h.Bin, "model.ini"), "7");

                Assert.Equal("\"OK\"", h.Run("/LV /SR")[0]);
                Assert.Equal(h.Eeprom().Take(128), File.ReadAllBytes(h.EepromFile));
                Assert.Equal("\"OK\"", h.Run("/LV /CA=1.5")[0]);
                // /CA turns the light on and /CR turns it off, as the script's light state shows.
                Assert.Equal("1", h.State("light"));
                Assert.Equal("\"OK\"", h.Run("/LV /CR")[0]);
                Assert.Equal(new[] { "1.5", "920", "1023", "800" }, new[] { "GAIN", "R", "G", "B" }.Select(h.Ini));
                Assert.Equal("0", h.State("light"));
                Assert.Equal("\"OK\"", h.Run("/LV /CSY")[0]);
                // Word 0 of this model's memory is 1023, so LDY is built from 1023.
                Assert.Equal(Harness.Table(1023), Harness.Words(File.ReadAllBytes(h.EepromFile)).Take(32));
                Assert.Equal("\"OK\"", h.Run("/LV /CSB")[0]);
                // 800 x 1.5 x (920 + 1023) / 2 / 800 = 1457, held at 1023.
                Assert.Equal(Harness.Table(1023), Harness.Words(File.ReadAllBytes(h.EepromFile)).Skip(32));
                Assert.Equal("\"OK\"", h.Run("/LV /DW")[0]);
                Assert.Equal(File.ReadAllBytes(h.EepromFile), h.Eeprom().Take(128));
                Assert.Equal(7, h.Eeprom()[0x3EF]);
            }
        }

        [Fact]
        public void Steps_DC_ScaleLdbByGain()
        {
            using (var h = new Harness())
            {
                h.StartProjector("NC1101L-A");
                Assert.Equal("\"OK\"", h.Run("/SR")[0]);
                // For this model, word 0 as read by /SR is 870.
                Assert.Equal(870, Harness.Words(File.ReadAllBytes(h.EepromFile))[0]);
                Assert.Equal("\"OK\"", h.Run("/CA=0.5")[0]);
                Assert.Equal("\"OK\"", h.Run("/CR")[0]);
                Assert.Equal(new[] { "783", "870", "800" }, new[] { "R", "G", "B" }.Select(h.Ini));
                Assert.Equal("\"OK\"", h.Run("/CSB")[0]);
                // 800 x 0.5 x (783 + 870) / 2 / 800 = 413.25
                Assert.Equal(Harness.Table(413), Harness.Words(File.ReadAllBytes(h.EepromFile)).Skip(32));
                Assert.Equal("\"OK\"", h.Run("/DW")[0]);
                Assert.Equal(413, h.Eeprom()[64] | h.Eeprom()[65] << 8);
                // No model.ini is written in this test, so the revision 1 comes from the model.ini
                // copied into Bin with the tool, which is where /DW reads it.
                Assert.Equal(1, h.Eeprom()[0x3EF]);
            }
        }

        [Theory]
        [InlineData("/LV /XX", true, false, "200")]
        [InlineData("/LV /CSY", true, false, "201")]
        [InlineData("/LV /CSB", true, true, "202")]
        [InlineData("/SR", false, false, "100")]
        public void Errors_EndInErrWithCode(string options, bool projector, bool eeprom, string code)
        {
            using (var h = new Harness())
            {
                if (projector) h.StartProjector();
                // A zeroed 128-byte EEPROM.bin gets /CSB past the missing-file check. No /CR has
                // stored B, and 202 is the code stepCSB gives when B reads as zero.
                if (eeprom) File.WriteAllBytes(h.EepromFile, new byte[128]);
                string[] end = h.Run(options);
                Assert.Equal("\"ERR\"", end[0]);
                Assert.Equal(code, end[1]);
                // The third line carries the error comment, which must not be empty.
                Assert.NotEqual("", end[2]);
            }
        }

        [Fact]
        public void GetMyIniKeyNum_MissingFirstKey_IsErrorMarker()
        {
            string ini = Path.Combine(Path.GetTempPath(), "ldcalib-keys.ini");
            File.WriteAllText(ini, "[MODEL]\r\nM1=A\r\nM2=B\r\n");
            Assert.Equal(new[] { "A", "B" }, Module1.GetMyIniKeyNum(ini, "MODEL", "M"));
            // A section with no first key gives a single CHR_ERROR entry instead of an empty
            // array.
            Assert.Equal(new[] { Module1.CHR_ERROR }, Module1.GetMyIniKeyNum(ini, "MODEL_DC", "M"));
        }
    }
}
