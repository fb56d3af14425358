using System;

namespace ReadWriteData
{
    partial class ReadWriteData
    {
        // write analog counts to two channels, then read those channels back.
        static unsafe void testReadWriteAnalogData(uint hDevice)
        {
            const Int32 BOARD_TYPE = 0;
            const byte FIRST_CHANNEL = 0;
            const Int32 CHANNEL_COUNT = 2;

            Int16[] writeData = { 1234, -5678 };
            Int16[] readData = new Int16[CHANNEL_COUNT];
            int returnValue;

            // Pin both arrays so the native calls can use them.
            fixed (Int16* pWrite = writeData, pRead = readData)
            {
                returnValue = isoLynx.slx200WriteAnalogCounts(hDevice, BOARD_TYPE, FIRST_CHANNEL, pWrite, CHANNEL_COUNT);
                Console.WriteLine("slx200WriteAnalogCounts() returned a {0}, wrote {1}", returnValue, string.Join(", ", writeData));

                returnValue = isoLynx.slx200ReadAnalogCounts(hDevice, BOARD_TYPE, FIRST_CHANNEL, pRead, CHANNEL_COUNT);
                Console.WriteLine("slx200ReadAnalogCounts() returned a {0}, read {1}", returnValue, string.Join(", ", readData));
            }
            Console.WriteLine();
        }

        // write digital levels to two channels, then read those channels back.
        static unsafe void testReadWriteDigitalData(uint hDevice)
        {
            const Int32 BOARD_TYPE = 0;
            const byte FIRST_CHANNEL = 0;
            const Int32 CHANNEL_COUNT = 2;

            Int32[] writeData = { 1, 0 };
            Int32[] readData = new Int32[CHANNEL_COUNT];
            int returnValue;

            // Pin both arrays so the native calls can use them.
            fixed (Int32* pWrite = writeData, pRead = readData)
            {
                returnValue = isoLynx.slx200WriteDigitalData(hDevice, BOARD_TYPE, FIRST_CHANNEL, pWrite, CHANNEL_COUNT);
                Console.WriteLine("slx200WriteDigitalData() returned a {0}, wrote {1}", returnValue, string.Join(", ", writeData));

                returnValue = isoLynx.slx200ReadDigitalData(hDevice, BOARD_TYPE, FIRST_CHANNEL, pRead, CHANNEL_COUNT);
                Console.WriteLine("slx200ReadDigitalData() returned a {0}, read {1}", returnValue, string.Join(", ", readData));
            }
            Console.WriteLine();
        }
    }
}
