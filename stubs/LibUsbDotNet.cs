// Stand-in for the LibUsbDotNet library (CLibUsb) and the logger board behind it, a device that
// can't be had here. Only the members DaltaNor.Logger calls. The board is attached only when the
// environment variable DALTANOR_BOARD names a folder: request 6 (status) answers YES, each OUT
// request 7 appends its frame in hex to <folder>/sent.txt, and each IN request 3 hands out the
// first line of <folder>/replies.txt (sender address, then the payload as hex bytes or "text" in
// quotes) as one FILE_END packet, or an empty packet when none is left. No robot logic.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text;

namespace LibUsbDotNet
{
    public class CLibUsb
    {
        public enum eDeviceState { Configure, Disconnect, Destroy }

        public class UsbDevice
        {
            public int IdVendor;
            public int IdProduct;
        }

        public class EndPoints
        {
            public void StopAllReadThreads() { }
        }

        static readonly object busy = new object();
        static readonly Encoding text = Encoding.GetEncoding(1252);

        public List<UsbDevice> Devices = new List<UsbDevice>();
        public EndPoints ActiveEndPoints = new EndPoints();

        static string Folder
        {
            get
            {
                string folder = Environment.GetEnvironmentVariable("DALTANOR_BOARD");
                return !string.IsNullOrEmpty(folder) && Directory.Exists(folder) ? folder : null;
            }
        }

        public void SetConfiguration(int configuration) { }
        public void ClaimInterface(int number) { }
        public void ReleaseInterface(int number) { }

        public void RefreshDevices(bool all)
        {
            lock (busy)
            {
                Devices.Clear();
                if (Folder != null)
                    Devices.Add(new UsbDevice { IdVendor = 0x04D8, IdProduct = 0x0016 });
            }
        }

        public bool Open(UsbDevice device)
        {
            return Folder != null;
        }

        public int SendControlMessage(byte requestType, byte request, short value, short index, byte[] buffer, int timeout)
        {
            lock (busy)
            {
                string folder = Folder;
                if (folder == null)
                    return -1;
                switch (request)
                {
                    case 6:
                        buffer[0] = 17;
                        break;
                    case 7:
                        int length = 5 + buffer[4] + (buffer[1] > buffer[4] + 4 ? 4 : 0);
                        File.AppendAllText(Path.Combine(folder, "sent.txt"),
                            BitConverter.ToString(buffer, 0, length).Replace('-', ' ') + Environment.NewLine);
                        break;
                    case 3:
                        Array.Clear(buffer, 0, buffer.Length);
                        byte[] reply = NextReply(folder);
                        if (reply != null)
                        {
                            buffer[0] = 1;
                            buffer[1] = reply[0];
                            buffer[2] = 3;
                            buffer[3] = (byte)(reply.Length - 1);
                            Array.Copy(reply, 1, buffer, 4, reply.Length - 1);
                        }
                        break;
                }
                return buffer.Length;
            }
        }

        // Takes the first non-blank line out of replies.txt and turns it into bytes.
        static byte[] NextReply(string folder)
        {
            string file = Path.Combine(folder, "replies.txt");
            if (!File.Exists(file))
                return null;
            List<string> lines = File.ReadAllLines(file, text).ToList();
            while (lines.Count > 0 && lines[0].Trim() == "")
                lines.RemoveAt(0);
            if (lines.Count == 0)
                return null;
            string line = lines[0];
            lines.RemoveAt(0);
            File.WriteAllLines(file, lines, text);

            List<byte> bytes = new List<byte>();
            string[] parts = line.Split('"');
            for (int i = 0; i < parts.Length; i++)
            {
                if (i % 2 == 1)
                    bytes.AddRange(text.GetBytes(parts[i]));
                else
                    foreach (string hex in parts[i].Split(new[] { ' ', '\t' }, StringSplitOptions.RemoveEmptyEntries))
                        bytes.Add(Convert.ToByte(hex, 16));
            }
            return bytes.ToArray();
        }
    }
}
