using System.Runtime.InteropServices;
using System;
/// <summary>
/// These are raw entry points into the native library. Every call returns an Int32 result code that
/// callers print and, in places, compare with zero.
/// </summary>
public class isoLynx
{
    [DllImport("slxcom.dll", CharSet = CharSet.Ansi)]
    public static extern unsafe Int32 slxOpenRtuPort(uint* phdl, char[] portName, Int32 baud, Int32 parity);
    [DllImport("slxcom.dll", CharSet = CharSet.Ansi)]
    public static extern unsafe Int32 slxOpenTcpPort(uint* phdl, char[] hostName, UInt16 portNo);
    [DllImport("slxcom.dll", CharSet = CharSet.Ansi)]
    public static extern Int32 slxClosePort(uint phdl);
    [DllImport("slxcom.dll", CharSet = CharSet.Ansi)]
    public static extern unsafe Int32 slxOpenDev(uint* dhdl, byte id, uint phdl);
    [DllImport("slxcom.dll", CharSet = CharSet.Ansi)]
    public static extern Int32 slxCloseDev(uint dhdl);
    [DllImport("slxcom.dll", CharSet = CharSet.Ansi)]
    public static extern unsafe Int32 slx200ReadAnalogCounts(uint dhdl, Int32 type, byte chan, Int16* data, Int32 qty);
    [DllImport("slxcom.dll", CharSet = CharSet.Ansi)]
    public static extern unsafe Int32 slx200WriteAnalogCounts(uint dhdl, Int32 type, byte chan, Int16* data, Int32 qty);
    [DllImport("slxcom.dll", CharSet = CharSet.Ansi)]
    public static extern unsafe Int32 slx200ReadDigitalData(uint dhdl, Int32 type, byte chan, Int32* data, Int32 qty);
    [DllImport("slxcom.dll", CharSet = CharSet.Ansi)]
    public static extern unsafe Int32 slx200WriteDigitalData(uint dhdl, Int32 type, byte chan, Int32* data, Int32 qty);
}

namespace ReadWriteData
{
    partial class ReadWriteData
    {
        static unsafe void Main(string[] args)
        {
            // These will be used in several calls, so save the values.
            uint hPort = 0;
            uint hDevice = 0;

            // Open the protocol. Set the parameters and make the call.
            if (openProtocol(ref hPort, ref hDevice) == 0)
            {
                // Now that we are connected we can read and write data.
                testReadWriteAnalogData(hDevice);

                // Now that we are connected we can read and write digital data.
                testReadWriteDigitalData(hDevice);

                // Close the protocol.
                closeProtocol(hPort, hDevice);
            }

            // Wait until a key is pressed before ending the program.
            Console.Write("Press any key to end program: ");
            Console.ReadKey();
        }

        // open the port and the device with the settings given in the constants.
        static unsafe int openProtocol(ref uint hPort, ref uint hDevice)
        {
            // Because this is a compile-time constant, only one branch below can ever run.
            // Switching transports means editing this value and rebuilding.
            const bool USE_TCP = false;
            const string SERIAL_PORT = "COM7";
            const int BAUD_RATE_19_2_KBAUD = 19200;
            const int PARITY_EVEN = 2;
            const string IP_ADDRESS = "192.168.0.220";
            const UInt16 IP_PORT_NUM = 502;
            const byte DEVICE_ID = 31;

            char[] hostName;
            char[] port;
            int baudRate;
            int parity;
            int returnValue;

            // Set the baud rate and parity to use.
            baudRate = BAUD_RATE_19_2_KBAUD;
            parity = PARITY_EVEN;

            // Create a copy using the character arrays (as required by the library), each ending in
            // the null that ends a C string.
            hostName = (IP_ADDRESS + '\0').ToCharArray();
            port = (SERIAL_PORT + '\0').ToCharArray();

            // Open the port. Set the parameters and make the call.
            fixed (uint* phPort = &hPort)
            {
                // Both handles are pinned so the native calls can write into the caller's ref
                // variables. The pointers are valid only inside these blocks.
                fixed (uint* phDevice = &hDevice)
                {
                    // Open the port using a serial port.
                    if (USE_TCP == false)
                    {
                        returnValue = isoLynx.slxOpenRtuPort(phPort, port, baudRate, parity);
                        Console.WriteLine("slxOpenRtuPort() returned a {0}", returnValue);
                    }
                    else
                    {   // Open the port using Modbus TCP.
                        returnValue = isoLynx.slxOpenTcpPort(phPort, hostName, IP_PORT_NUM);
                        Console.WriteLine("slxOpenTcpPort() returned a {0}", returnValue);
                    }

                    // Open the device with the open port handle and device ID, if the port opened.
                    if (returnValue == 0)
                    {
                        returnValue = isoLynx.slxOpenDev(phDevice, DEVICE_ID, hPort);

                        // Display the return value. Main closes only a device that opened, so
                        // release the port here if it did not.
                        Console.WriteLine("slxOpenDev() returned a {0}", returnValue);
                        if (returnValue != 0)
                            isoLynx.slxClosePort(hPort);
                    }
                }
            }

            // Send a new line to an output.
            Console.WriteLine();

            return returnValue;
        }

        // close the port.
        static int closeProtocol(uint hPort, uint hDevice)
        {
            int returnValue;

            // Display the return value of closing the device.
            returnValue = isoLynx.slxCloseDev(hDevice);
            Console.WriteLine("slxCloseDev() returned a {0}", returnValue);

            // close the port. Display the return value.
            returnValue = isoLynx.slxClosePort(hPort);
            Console.WriteLine("slxClosePort() returned a {0}", returnValue);

            // Only the port close code is returned. The device close code is printed and then
            // overwritten.
            return returnValue;
        }
    }
}
