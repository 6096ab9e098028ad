/*
 * Tests Config by running each scenario in a new application domain whose configuration is a
 * temporary file. The test then compares the strings that the scenario reported. Start creates the
 * domain and runs the delegate. It then returns the "read" slot that Report filled and unloads the
 * domain. Calling Start twice on one file checks that saved values survive into a later start.
 */
using System;
using System.IO;
using System.Linq;
using System.Text.RegularExpressions;
using Xunit;

namespace ReadQRCode
{
    public class ConfigTests
    {
        /// <summary>
        /// This configuration has no appSettings section, so the setters must create every entry
        /// from nothing.
        /// </summary>
        private const String Empty = "<configuration/>";

        private static String NewConfigFile(String xml)
        {
            String path = Path.GetTempFileName();
            File.WriteAllText(path, xml);
            return path;
        }

        /// <summary>
        /// Runs one start of a program that uses Config: a new application domain whose exe
        /// configuration is the given file. A start of its own is needed because Mono's
        /// RefreshSection does nothing, so within one start the getters keep what they first read.
        /// </summary>
        private static String[] Start(String configFile, CrossAppDomainDelegate run)
        {
            AppDomain start = AppDomain.CreateDomain("start", null, new AppDomainSetup
            {
                ApplicationBase = AppDomain.CurrentDomain.BaseDirectory,
                ConfigurationFile = configFile
            });
            try
            {
                start.DoCallBack(run);
                // If the delegate never calls Report, GetData gives null, so Start returns null
                // rather than throwing.
                return (String[])start.GetData("read");
            }
            finally
            {
                // The domain is unloaded in finally, so a delegate that throws still frees it, and
                // its exception reaches the caller, which the null test relies on.
                AppDomain.Unload(start);
            }
        }

        private static void Report(params object[] values)
        {
            // The values are turned into strings before storing so that they can cross the domain
            // boundary. A null stays null, so a missing PortName shows as null rather than as
            // text.
            AppDomain.CurrentDomain.SetData("read", values.Select(v => v == null ? null : v.ToString()).ToArray());
        }

        private static void ReportAll()
        {
            Report(Config.PortName, Config.Baudrate, Config.DataBits, Config.StopBits, Config.Parity,
                Config.Handshake, Config.Dts, Config.Rts);
        }

        [Fact]
        public void AllSettingsAreSavedAndReadBackAlsoAfterTheProgramStartsAgain()
        {
            String file = NewConfigFile(Empty);
            // These are in the same order as ReportAll reports them: port name, baud rate, data
            // bits, stop bits, parity, handshake, Dts, Rts.
            String[] saved = { "COM7", "57600", "8", "2", "1", "3", "1", "1" };

            Assert.Equal(saved, Start(file, () =>
            {
                Config.PortName = "COM7";
                Config.Baudrate = 57600;
                Config.DataBits = 8;
                Config.StopBits = 2;
                Config.Parity = 1;
                Config.Handshake = 3;
                Config.Dts = 1;
                Config.Rts = 1;
                ReportAll();
            }));
            // This second start only reads, so matching values must have come from the file rather
            // than from memory.
            Assert.Equal(saved, Start(file, ReportAll));
        }

        [Fact]
        public void MissingOrNonNumericValuesReadZeroAndAMissingPortNameReadsNull()
        {
            // Baudrate holds "fast" and DataBits is absent, and the test expects both of them to
            // read 0.
            String file = NewConfigFile("<configuration><appSettings><add key=\"Baudrate\" value=\"fast\" /></appSettings></configuration>");

            Assert.Equal(new String[] { null, "0", "0" },
                Start(file, () => Report(Config.PortName, Config.Baudrate, Config.DataBits)));
        }

        [Fact]
        public void NullPortNameThrowsAndLeavesTheFileUnchanged()
        {
            String before = "<configuration><appSettings><add key=\"PortName\" value=\"COM1\" /></appSettings></configuration>";
            String file = NewConfigFile(before);

            Assert.Throws<NullReferenceException>(() => Start(file, () => Config.PortName = null));

            // The exact text is compared, so the setter must throw before writing anything.
            Assert.Equal(before, File.ReadAllText(file));
        }

        [Fact]
        public void SettingAnExistingKeyAgainKeepsOneEntryWithTheLastValue()
        {
            String file = NewConfigFile(Empty);

            Assert.Equal(new[] { "2" }, Start(file, () =>
            {
                Config.Handshake = 1;
                Config.Handshake = 2;
                Report(Config.Handshake);
            }));
            // Counting key attributes in the raw file catches a duplicate add element that a
            // getter reading one value could hide.
            Assert.Single(Regex.Matches(File.ReadAllText(file), "key=\"Handshake\""));
        }

        [Fact]
        public void ChoiceListsOfferTheStandardSerialValues()
        {
            // These lists are read in the test's own domain without Start or a config file.
            Assert.Contains(57600, Config.BaudrateData);
            Assert.Equal(new[] { 5, 6, 7, 8 }, Config.DataBitsData);
            Assert.Equal(new[] { 1.0, 1.5, 2.0 }, Config.StopBitsData);
        }
    }
}
