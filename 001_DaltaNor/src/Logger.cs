/*
 * Talks to a USB-to-I2C bridge through vendor control transfers: it opens the device matching
 * fixed vendor and product IDs, polls a one-byte status, sends one framed packet per call to an
 * I2C address and assembles incoming packets into files. A send waits for YES, writes the frame,
 * then polls status for the outcome. Receiving appends packet payloads until a FILE_END or
 * GRAPHIC_COMMAND packet arrives. The transfer calls rely on the device opened by lookForLogger,
 * and byte counters feed a throughput average.
 */
using LibUsbDotNet;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading;
using System.IO;

namespace DaltaNor
{
    public class Logger
    {
        const int VENDOR_ID = 0x4D8;
        const int PRODUCT_ID = 0x16;

        /// <summary>
        /// Vendor request codes: 6 reads the status byte and 7 carries a frame toward the I2C bus;
        /// receiving uses request 3.
        /// </summary>
        const int USB_READY_TO_RECEIVE = 6;
        const int PC_TO_I2C_DATA = 7;

        const int YES = 17;
        const int NO = 34;
        const int ERROR = 51;

        const int SEND_TIMEOUT = 20;
        const int BUFFER_SIZE = 64;
        const int MAX_FILE_LENGHT = 16320;

        private const ushort POLY = 0xA001;

        /// <summary>
        /// The long timeout bounds the ready wait, the wait for a verdict after sending, and the
        /// silence allowed between received packets.
        /// </summary>
        TimeSpan TIMEOUT_MS = TimeSpan.FromMilliseconds(4000);
        TimeSpan TIMEOUT_FAST_MS = TimeSpan.FromMilliseconds(10);
        /// <summary>
        /// bufferOUT is reused by every send and sent whole, so bytes past the current frame keep
        /// what earlier, longer frames left there.
        /// </summary>
        byte[] buffer = new byte[BUFFER_SIZE];
        byte[] bufferOUT = new byte[BUFFER_SIZE];


        long bytesOut = 0;
        long bytesIn = 0;
        DateTime timeStartStatistics = DateTime.Now;

        CLibUsb myLogger = null;

        public Logger() 
        {
            this.myLogger = new CLibUsb();
        }

        /// <summary>
        /// On Configure, selects configuration 1 and claims interface 0; on Disconnect, undoes this
        /// in reverse order, stopping read threads before releasing the interface.
        /// </summary>
        void usb_DeviceState(object sender, CLibUsb.eDeviceState State)
        {
            switch (State)
            {
                case CLibUsb.eDeviceState.Configure:
                    myLogger.SetConfiguration(1);
                    myLogger.ClaimInterface(0);
                    break;
                case CLibUsb.eDeviceState.Disconnect:
                    myLogger.ActiveEndPoints.StopAllReadThreads();
                    myLogger.ReleaseInterface(0);
                    myLogger.SetConfiguration(0);
                    break;
                case CLibUsb.eDeviceState.Destroy:
                    break;
            }


        }

        /// <summary>
        /// Opens only the first listed device with both IDs matching and returns the result of
        /// Open; no match gives false.
        /// </summary>
        public bool lookForLogger()
        {
            this.myLogger.RefreshDevices(true);
            for (int i = 0; i < this.myLogger.Devices.Count; i++)
            {
                var d = this.myLogger.Devices[i];
                
                if ((d.IdVendor == VENDOR_ID) && (d.IdProduct == PRODUCT_ID))
                {
                    return this.myLogger.Open(d);
                    
                }
            }

            return false;
        }

        public byte getStatus()
        {
            if (myLogger != null)
            {
                try
                {
                    buffer[0] = 0;
                    // 0xC0 is a device-to-host vendor request. buffer[0] is cleared first so a
                    // reply carrying no data reads 0, which is not a known code and so yields
                    // ERROR.
                    myLogger.SendControlMessage(0xC0, USB_READY_TO_RECEIVE, 0x0, 0x0, buffer, SEND_TIMEOUT);
                }
                catch (Exception)
                {
                    buffer[0] = ERROR;
                }
                if (buffer[0] == YES)
                    return YES;
                else if (buffer[0] == ERROR)
                    return ERROR;
                else if (buffer[0] == NO)
                    return NO;
            }
            return ERROR;
        }

        public bool waitForReadyToSend(bool fast)
        {
            TimeSpan timeout = fast ? TIMEOUT_FAST_MS : TIMEOUT_MS;

            DateTime start = DateTime.Now;

            // Polls with no pause; NO keeps it waiting, ERROR stops it at once, and reaching the
            // timeout returns false.
            while ((DateTime.Now - start) < timeout)
            {
                byte result = getStatus();
                
                if ((result == YES))
                    return true;

                if (result == ERROR)
                    return false;
            }
            

            return false;
        }

        private ushort CRC_modbus(ref byte[] Data, byte offset, byte MessageLength)
        {

            return CRC_modbus(0xFFFF, ref Data, offset, MessageLength);
        }
        /// <summary>
        /// CRC-16 with the reflected polynomial 0xA001 as in Modbus, starting from oldCrc so
        /// separate ranges chain into one checksum; the byte-sized index requires offset +
        /// MessageLength to stay at most 255.
        /// </summary>
        private ushort CRC_modbus(ushort oldCrc, ref byte[] Data, byte offset, byte MessageLength)
        {

            ushort crc = oldCrc;

            byte temp;
            // aggiorno il crc per ogni byte
            for (byte i = offset; i < MessageLength + offset; i++)
            {
                temp = Data[i];
                crc ^= temp;

                for (byte j = 0; j < 8; j++)
                {
                    if ((crc & 0x0001) == 0x0001)
                    {
                        crc >>= 1;
                        crc ^= POLY;
                    }
                    else
                    {
                        crc >>= 1;
                    }
                }
            }
            return (crc);
        }
        /// <summary>
        /// Up to three attempts; a device that is not ready, a failed transfer or a reply timeout
        /// returns false at once without another attempt.
        /// </summary>
        public bool sendFile(byte I2CAddress, byte[] file, bool fast, bool sendCRC)
        {
            byte tentativi = 3;
            while (tentativi > 0)
            {
                bool semaforo = waitForReadyToSend(fast);

                if (semaforo)
                {
                    int result = 0;
                    byte bytes_CRC = sendCRC ? (byte)3 : (byte)0;
                    bufferOUT[0] = I2CAddress;
                    // Frame: [0] destination, [1] length, [2] logger address as sender, [3]
                    // FILE_END, [4] payload length, [5..] payload. For a 10-byte file with CRC,
                    // [1] = 10 + 3 + 3 + 1 = 17, the CRC sits at [15] and [16], and 0xFF sits at
                    // [17] and [18].
                    bufferOUT[1] = (byte)(file.Length + 3 + bytes_CRC + 1 );
                    bufferOUT[2] = I2C_dralalia.getLogger_address();
                    bufferOUT[3] = (byte)I2C_dralalia.I2C_TIPI_PACCHETTI.FILE_END;
                    bufferOUT[4] = (byte)file.Length;
                    // With more than 59 payload bytes, CopyTo throws here, outside the try and
                    // before anything is sent; with CRC the four trailing bytes limit the payload
                    // to 55.
                    file.CopyTo(bufferOUT, 5);

                    if (sendCRC)
                    {
                        // The CRC covers byte 0 and bytes 2 to 4 + file.Length, skipping the
                        // length byte, and is stored high byte first.
                        ushort crc = CRC_modbus(ref bufferOUT, 0, 1);
                        crc = CRC_modbus(crc, ref bufferOUT, 2, (byte)(file.Length + 3));
                        bufferOUT[5 + file.Length] = (byte) (crc >> 8);
                        bufferOUT[5 + file.Length + 1] = (byte)crc;
                        bufferOUT[5 + file.Length + 2] = 0xff;
                        bufferOUT[5 + file.Length + 3] = 0xff;
                    }
                    
                    try
                    {
                        result = myLogger.SendControlMessage(0x40, PC_TO_I2C_DATA, 0x0, 0x0, bufferOUT, SEND_TIMEOUT);
                        if (result < 0)
                            return false;
                    }
                    catch (System.Exception)
                    {
                        return false;
                    }

                    byte risposta;
                    // After the send, keeps polling until the device reports YES or ERROR, or
                    // gives up with false after 4 s. Only ERROR leads to a retry.
                    DateTime inizioAttesa = DateTime.Now;
                    do
                    {
                        risposta = getStatus();
                        if (risposta == YES)
                        {
                            // Counts 9 bytes plus the payload whether or not a CRC was added.
                            bytesOut += 5 + file.Length + 3 + 1;
                            return true;
                        }
                           
                    }
                    while (risposta != ERROR && (DateTime.Now - inizioAttesa) < TIMEOUT_MS);
                    if (risposta != ERROR)
                        return false;
                }
                else
                    return false;
                tentativi--;

                Console.WriteLine("[[ RITENTO ]]");

            }
            return false;
        }
        public bool sendFile(byte I2CAddress, MemoryStream file, bool sendCRC)
        {
            return sendFile(I2CAddress,file.ToArray(),false, sendCRC);
        }

        public bool sendFile(byte I2CAddress, MemoryStream file, bool fast, bool sendCRC)
        {
            return sendFile(I2CAddress,file.ToArray(),fast,sendCRC);
        }


        public byte[] getFile()
        {
            I2C_dralalia.I2C_TIPI_PACCHETTI lastPacketType = I2C_dralalia.I2C_TIPI_PACCHETTI.NULLO;
            return getFile(ref lastPacketType);
        }
        /// <summary>
        /// In each polled packet, a nonzero [0] means data is present, [2] is the packet type, [3]
        /// the payload count and [4..] the payload. Payloads are appended in arrival order,
        /// including the final packet's.
        /// </summary>
        public byte[] getFile(ref I2C_dralalia.I2C_TIPI_PACCHETTI lastPacketType)
        {
            bool fine = false;
            

            byte[] buffer = new byte[BUFFER_SIZE];
            List<byte> receivedFile = new List<byte>();
            int numBytesRead;
            DateTime start = DateTime.Now;
            
            while (!fine && (DateTime.Now - start) < this.TIMEOUT_MS)
            {
                numBytesRead = myLogger.SendControlMessage(0xC0, 3, 0x0, 0x0, buffer, SEND_TIMEOUT);
                
                if (numBytesRead < 0)
                    throw new Exception("Logger device not connected");

                if (buffer[0] != 0)
                {
                    // Restarting the clock for each packet makes the 4 s limit measure silence,
                    // not total transfer time.
                    start = DateTime.Now;
                    for (int i = 0; i < buffer[3]; i++)
                    {
                        receivedFile.Add(buffer[i + 4]);
                    }

                    
                    if (buffer[2] == (byte)I2C_dralalia.I2C_TIPI_PACCHETTI.FILE_END ||
                        buffer[2] == (byte)I2C_dralalia.I2C_TIPI_PACCHETTI.GRAPHIC_COMMAND)
                    {
                        fine = true;
                        lastPacketType = (I2C_dralalia.I2C_TIPI_PACCHETTI)buffer[2];
                        bytesIn += receivedFile.Count;
                        return receivedFile.ToArray();
                    }

                }

                Thread.Sleep(10);
            }

            // Reached after 4 s without a packet; any partial file is dropped.
            throw new Exception("errore in ricezione");
        }


        public byte[] getFileNoWait(ref I2C_dralalia.I2C_TIPI_PACCHETTI lastPacketType)
        {
            byte dummy = 0x00;
            return getFileNoWait(ref lastPacketType, ref dummy);
        }
        /// <summary>
        /// A single poll: returns the payload only when this packet ends a file and otherwise an
        /// empty array, and a non-final packet's payload is not kept for later calls. mittente is
        /// set to the sender byte [1] whenever data arrived, even if an empty array is returned.
        /// </summary>
        public byte[] getFileNoWait(ref I2C_dralalia.I2C_TIPI_PACCHETTI lastPacketType, ref byte mittente)
        {


            byte[] buffer = new byte[BUFFER_SIZE];
            List<byte> receivedFile = new List<byte>();
            mittente = 0;
            int numBytesRead = myLogger.SendControlMessage(0xC0, 3, 0x0, 0x0, buffer, SEND_TIMEOUT);

            if (numBytesRead < 0)
                throw new Exception("Logger device not connected");

            if (buffer[0] != 0)
            {
                if (mittente == 0)
                    mittente = buffer[1];
                for (int i = 0; i < buffer[3]; i++)
                {
                    receivedFile.Add(buffer[i + 4]);
                }


                if (buffer[2] == (byte)I2C_dralalia.I2C_TIPI_PACCHETTI.FILE_END ||
                    buffer[2] == (byte)I2C_dralalia.I2C_TIPI_PACCHETTI.GRAPHIC_COMMAND)
                {

                    lastPacketType = (I2C_dralalia.I2C_TIPI_PACCHETTI)buffer[2];
                    bytesIn += receivedFile.Count;
                    return receivedFile.ToArray();
                }
            }


            return new byte[0];
        }

        public String getVersion()
        {
            // Reports the version of the assembly containing this class, not the caller's.
            System.Reflection.Assembly assembly = System.Reflection.Assembly.GetExecutingAssembly();
            System.Reflection.AssemblyName asmName = assembly.GetName();
            Version version = asmName.Version;
            return version.ToString();
        }

        public void resetStatistics()
        {
            this.bytesOut = 0;
            this.bytesIn = 0;
            this.timeStartStatistics = DateTime.Now;
        }

        public long getBytesIn()
        {
            return bytesIn;
        }

        public long getBytesOut()
        {
            return bytesOut;
        }

        public void getStatistics(ref long bytesOutPerSec, ref long bytesInPerSec)
        {
            TimeSpan intervallo = DateTime.Now - timeStartStatistics;
            // Under 100 ms both rates are 0 rather than figures from a tiny interval. E.g. 2000
            // bytes out over 500 ms gives 2000 / 500 × 1000 = 4000 bytes per second.
            if (intervallo.TotalMilliseconds > 100)
            {
                bytesOutPerSec = (long)(((float)bytesOut / (float)intervallo.TotalMilliseconds) * 1000);
                bytesInPerSec = (long)(((float)bytesIn / (float)intervallo.TotalMilliseconds) * 1000);
            }
            else
            {
                bytesOutPerSec = 0;
                bytesInPerSec = 0;
            }
        }
    }
}
