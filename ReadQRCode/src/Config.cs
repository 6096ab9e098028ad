/*
 * Keeps serial-port settings as string entries in the appSettings section of the application's
 * configuration file, and reads and writes them through static properties. Each getter reads the
 * section through ConfigurationManager.AppSettings. The integer getters parse that text and fall
 * back to 0 when the key is missing or not a whole number. Each setter opens the executable's
 * configuration, creates the key if needed, overwrites its value, saves the file, and refreshes
 * the section so the next read sees the new text. Three static lists hold candidate baud rates,
 * data-bit counts and stop-bit values, and nothing here checks stored settings against them.
 */
using System;
using System.Collections.Generic;
using System.IO.Ports;
using System.Linq;
using System.Configuration;

namespace ReadQRCode
{
    /// <summary>
    /// Has no instance state, since every member is static, so all callers share the one
    /// configuration file and the one cached appSettings section.
    /// </summary>
    class Config
    {
        /// <summary>
        /// These key names are what the getters and setters look up, so each one must match the key
        /// spelled in the appSettings section exactly, or reads return null or 0.
        /// </summary>
        private const String PortNameCFG = "PortName";
        private const String BaudrateCFG = "Baudrate";
        private const String DataBitsCFG = "DataBits";
        private const String StopBitsCFG = "StopBits";
        private const String ParityCFG = "Parity";
        private const String HandshakeCFG = "Handshake";
        private const String DtsCFG = "Dts";
        private const String RtsCFG = "Rts";

        /// <summary>
        /// Unlike the integer properties, the getter returns the raw text, which is null when the
        /// key is absent.
        /// </summary>
        public static String PortName
        {
            get
            {
                return ConfigurationManager.AppSettings[PortNameCFG];
            }
            set
            {
                // A null value throws NullReferenceException here, before the configuration file
                // is opened, so nothing is written.
                String data = value.ToString();

                // ConfigurationUserLevel.None opens the configuration file of the running
                // executable, not a per-user file, so the change is shared by every user of that
                // install.
                System.Configuration.Configuration config = ConfigurationManager.OpenExeConfiguration(ConfigurationUserLevel.None);

                // Add fails on nothing here because it runs only for an absent key; the assignment
                // below then overwrites the value for both new and existing keys.
                if (!config.AppSettings.Settings.AllKeys.Contains(PortNameCFG))
                {
                    config.AppSettings.Settings.Add(PortNameCFG, data);
                }
                // Change PortName property
                config.AppSettings.Settings[PortNameCFG].Value = data;

                // Modified mode writes only changed settings, and Save persists to disk
                // immediately. Each setter call therefore rewrites the file, so setting all eight
                // properties saves it eight times.
                config.Save(ConfigurationSaveMode.Modified);

                //force a reload of a changed section.

                ConfigurationManager.RefreshSection(config.AppSettings.SectionInformation.Name);
            }
        }
        /// <summary>
        /// Holds the rate as decimal text. For example, setting 9600 stores "9600" and the getter
        /// parses it back to 9600.
        /// </summary>
        public static int Baudrate
        {
            get
            {
                String baudrateStr = ConfigurationManager.AppSettings[BaudrateCFG];
                int baudrate = 0;
                // TryParse returns false for null, empty or non-numeric text such as "fast", and
                // for numbers too large for an int, so all of these read as 0 rather than
                // throwing.
                if (!Int32.TryParse(baudrateStr , out baudrate))
                {
                    return 0;
                }
                return baudrate;
            }
            set
            {
                // The same open, add-if-missing, overwrite, save and refresh sequence is repeated
                // in every integer setter; only the key constant differs.
                String data = value.ToString();

                System.Configuration.Configuration config = ConfigurationManager.OpenExeConfiguration(ConfigurationUserLevel.None);

                if (!config.AppSettings.Settings.AllKeys.Contains(BaudrateCFG))
                {
                    config.AppSettings.Settings.Add(BaudrateCFG, data);
                }
                // Change Baudrate property
                config.AppSettings.Settings[BaudrateCFG].Value = data;

                config.Save(ConfigurationSaveMode.Modified);

                //force a reload of a changed section.

                ConfigurationManager.RefreshSection(config.AppSettings.SectionInformation.Name);
            }
        }

        /// <summary>
        /// Stored as decimal text, with 0 when absent or unparsable. A caller cannot tell a stored
        /// "0" from a missing key.
        /// </summary>
        public static int DataBits {
            get
            {
                String dataBitsStr = ConfigurationManager.AppSettings[DataBitsCFG];
                int dataBit = 0;
                if (!Int32.TryParse(dataBitsStr, out dataBit))
                {
                    return 0;
                }
                return dataBit;
            }
            set
            {
                String data = value.ToString();

                System.Configuration.Configuration config = ConfigurationManager.OpenExeConfiguration(ConfigurationUserLevel.None);

                if (!config.AppSettings.Settings.AllKeys.Contains(DataBitsCFG))
                {
                    config.AppSettings.Settings.Add(DataBitsCFG, data);
                }
                // Change DataBits property
                config.AppSettings.Settings[DataBitsCFG].Value = data;

                config.Save(ConfigurationSaveMode.Modified);

                //force a reload of a changed section.

                ConfigurationManager.RefreshSection(config.AppSettings.SectionInformation.Name);
            }
        }

        /// <summary>
        /// Like the other integer properties, the setter takes an int, so it always writes a
        /// whole-number string.
        /// </summary>
        public static int StopBits
        {
            get
            {
                String stopBitsStr = ConfigurationManager.AppSettings[StopBitsCFG];
                int stopBit = 0;
                if (!Int32.TryParse(stopBitsStr, out stopBit))
                {
                    return 0;
                }
                return stopBit;
            }
            set
            {
                String data = value.ToString();

                System.Configuration.Configuration config = ConfigurationManager.OpenExeConfiguration(ConfigurationUserLevel.None);

                if (!config.AppSettings.Settings.AllKeys.Contains(StopBitsCFG))
                {
                    config.AppSettings.Settings.Add(StopBitsCFG, data);
                }
                // Change StopBits property
                config.AppSettings.Settings[StopBitsCFG].Value = data;

                config.Save(ConfigurationSaveMode.Modified);

                //force a reload of a changed section.

                ConfigurationManager.RefreshSection(config.AppSettings.SectionInformation.Name);
            }
        }

        /// <summary>
        /// The integer is stored and returned unchanged, and the getter applies no range check, so
        /// any int written here is read back as-is.
        /// </summary>
        public static int Parity
        {
            get
            {
                String parityStr = ConfigurationManager.AppSettings[ParityCFG];
                int parity = 0;
                if (!Int32.TryParse(parityStr, out parity))
                {
                    return 0;
                }
                return parity;
            }
            set
            {
                String data = value.ToString();

                System.Configuration.Configuration config = ConfigurationManager.OpenExeConfiguration(ConfigurationUserLevel.None);

                if (!config.AppSettings.Settings.AllKeys.Contains(ParityCFG))
                {
                    config.AppSettings.Settings.Add(ParityCFG, data);
                }
                // Change Parity property
                config.AppSettings.Settings[ParityCFG].Value = data;

                config.Save(ConfigurationSaveMode.Modified);

                //force a reload of a changed section.

                ConfigurationManager.RefreshSection(config.AppSettings.SectionInformation.Name);
            }
        }

        /// <summary>
        /// Follows the same rules as Parity: a plain integer with no range check, and 0 when the
        /// key is missing or not numeric.
        /// </summary>
        public static int Handshake
        {
            get
            {
                String handshakeStr = ConfigurationManager.AppSettings[HandshakeCFG];
                int handshake = 0;
                if (!Int32.TryParse(handshakeStr, out handshake))
                {
                    return 0;
                }
                return handshake;
            }
            set
            {
                String data = value.ToString();

                System.Configuration.Configuration config = ConfigurationManager.OpenExeConfiguration(ConfigurationUserLevel.None);

                if (!config.AppSettings.Settings.AllKeys.Contains(HandshakeCFG))
                {
                    config.AppSettings.Settings.Add(HandshakeCFG, data);
                }
                // Change Handshake property
                config.AppSettings.Settings[HandshakeCFG].Value = data;

                config.Save(ConfigurationSaveMode.Modified);

                //force a reload of a changed section.

                ConfigurationManager.RefreshSection(config.AppSettings.SectionInformation.Name);
            }
        }

        /// <summary>
        /// Stored as an integer with no range check; a missing or unreadable key reads as 0.
        /// </summary>
        public static int Dts
        {
            get
            {
                String dtsStr = ConfigurationManager.AppSettings[DtsCFG];
                int dts = 0;
                if (!Int32.TryParse(dtsStr, out dts))
                {
                    return 0;
                }
                return dts;
            }
            set
            {
                String data = value.ToString();

                System.Configuration.Configuration config = ConfigurationManager.OpenExeConfiguration(ConfigurationUserLevel.None);

                if (!config.AppSettings.Settings.AllKeys.Contains(DtsCFG))
                {
                    config.AppSettings.Settings.Add(DtsCFG, data);
                }
                // Change Dts property
                config.AppSettings.Settings[DtsCFG].Value = data;

                config.Save(ConfigurationSaveMode.Modified);

                //force a reload of a changed section.

                ConfigurationManager.RefreshSection(config.AppSettings.SectionInformation.Name);
            }
        }

        /// <summary>
        /// Stored as an integer with no range check; a missing or unreadable key reads as 0.
        /// </summary>
        public static int Rts
        {
            get
            {
                String rtsStr = ConfigurationManager.AppSettings[RtsCFG];
                int rts = 0;
                if (!Int32.TryParse(rtsStr, out rts))
                {
                    return 0;
                }
                return rts;
            }
            set
            {
                String data = value.ToString();

                System.Configuration.Configuration config = ConfigurationManager.OpenExeConfiguration(ConfigurationUserLevel.None);

                if (!config.AppSettings.Settings.AllKeys.Contains(RtsCFG))
                {
                    config.AppSettings.Settings.Add(RtsCFG, data);
                }
                // Change Rts property
                config.AppSettings.Settings[RtsCFG].Value = data;

                config.Save(ConfigurationSaveMode.Modified);

                //force a reload of a changed section.

                ConfigurationManager.RefreshSection(config.AppSettings.SectionInformation.Name);
            }
        }

        /// <summary>
        /// These are public mutable static lists, so any code can add or remove entries at run
        /// time, and the Baudrate property does not consult them.
        /// </summary>
        public static List<int> BaudrateData = new List<int>()
        {
            100, 300, 600, 1200, 2400, 4800, 9600, 14400, 19200, 38400, 56000, 57600, 115200, 128000, 256000
        };
        /// <summary>
        /// Lists the data-bit counts 5 to 8; the DataBits property accepts and returns any int
        /// regardless of this list.
        /// </summary>
        public static List<int> DataBitsData = new List<int>{
            5,6,7,8
        };
        /// <summary>
        /// Unlike the other two lists, this one holds doubles, because it includes the fractional
        /// value 1.5 alongside 1.0 and 2.0.
        /// </summary>
        public static List<double> StopBitsData = new List<double>()
        {
            1.0,1.5,2.0
        };
    }
}
