/*
 * Takes an optional port name and baud rate from the command line, stores any that are given
 * through Config's setters, and then prints every setting and choice list through Config's
 * getters.
 */
using System;

namespace ReadQRCode
{
    /// <summary>
    /// Example start of Config: ReadQRCodeExample [PortName [Baudrate]] saves what is given in
    /// ReadQRCodeExample.exe.config, then prints all eight settings and the choice lists.
    /// </summary>
    class Program
    {
        static int Main(string[] args)
        {
            int baudrate = 0;
            // The baud rate is parsed before any setter runs, so a bad second argument exits with
            // code 1 without saving the port name either; for example, "COM3 fast" changes
            // nothing.
            if (args.Length > 1 && !Int32.TryParse(args[1], out baudrate))
            {
                Console.Error.WriteLine("Baudrate must be a whole number: " + args[1]);
                return 1;
            }
            if (args.Length > 0)
            {
                Config.PortName = args[0];
            }
            if (args.Length > 1)
            {
                Config.Baudrate = baudrate;
            }
            Console.WriteLine("PortName:  " + Config.PortName);
            Console.WriteLine("Baudrate:  " + Config.Baudrate);
            Console.WriteLine("DataBits:  " + Config.DataBits);
            Console.WriteLine("StopBits:  " + Config.StopBits);
            Console.WriteLine("Parity:    " + Config.Parity);
            Console.WriteLine("Handshake: " + Config.Handshake);
            Console.WriteLine("Dts:       " + Config.Dts);
            Console.WriteLine("Rts:       " + Config.Rts);
            // String.Join over the whole list prints each choice, such as the baud rates,
            // separated by a comma and a space.
            Console.WriteLine("BaudrateData: " + String.Join(", ", Config.BaudrateData));
            Console.WriteLine("DataBitsData: " + String.Join(", ", Config.DataBitsData));
            Console.WriteLine("StopBitsData: " + String.Join(", ", Config.StopBitsData));
            return 0;
        }
    }
}
