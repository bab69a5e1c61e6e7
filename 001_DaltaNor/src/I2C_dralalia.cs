/*
 * Converts device numbers to 8-bit I2C addresses and back, using fixed addresses or blocks that
 * start at a base and step by two, and lists the packet-type codes carried in frames. All members
 * are static.
 */
namespace DaltaNor
{
    public class I2C_dralalia
    {
        public const byte I2C_ADDR_RTC = 0xd0; /* 1101'0000 */
        public const byte I2C_ADDR_PLC = 0xc0; /* 1100'0000 */
        public const byte I2C_ADDR_LOGGER_USB = 0xe0; /* 1110'0000 */

        public const byte I2C_BASEADDR_IO = 0x10; /* 0001'0000 */
        public const byte I2C_BASEADDR_PRG = 0xa0; /* 1010'0000 */

        public const byte I2C_MAX_PRG_ISTANCES = 16;
        public const byte I2C_MAX_LFT_ISTANCES = 16;
        public const byte I2C_MAX_LCI_ISTANCES = 16;

        public enum I2C_TIPI_PACCHETTI
        {
            NULLO = 0,
            FILE_BEGIN,
            FILE_TOKEN,
            FILE_END,
            GRAPHIC_COMMAND,
        }

        public static byte getLCI_address(byte Lci_n)
        {
            // E.g. LCI 3 → 0x10 + (3 − 1) × 2 = 0x14; the byte cast keeps only the low 8 bits of
            // the int result.
            return (byte)(I2C_BASEADDR_IO + (Lci_n - 1) * 2);
        }

        public static byte getLCI_number(byte Lci_address)
        {
            // Inverse of getLCI_address: 0x14 → (0x04 / 2) + 1 = 3.
            return (byte)(((Lci_address - I2C_BASEADDR_IO) / 2) + 1);
        }

        public static byte getDPU_address()
        {
            return I2C_ADDR_PLC;
        }

        public static byte getLogger_address()
        {
            return I2C_ADDR_LOGGER_USB;
        }
        public static byte getIPU_address(int Ipu_n)
        {
            return (byte)(I2C_BASEADDR_PRG + (Ipu_n - 1) * 2);
        }
        public static byte getLiftOut_address(int LiftOut_n)
        {
            // This block begins at 0xA0 − 0x20 = 0x80, so number 2 gives 0x82.
            return (byte)(I2C_BASEADDR_PRG - I2C_BASEADDR_IO * 2 + (LiftOut_n - 1) * 2);
        }

        public static string getName_from_address(byte address)
        {
            // Only 0x10 through 0x30 inclusive get an LCI name; any other address is shown in
            // decimal, e.g. 0xC0 → "address: 192".
            if ((address >= I2C_BASEADDR_IO) && (address <= I2C_BASEADDR_IO + I2C_BASEADDR_IO * 2))
                return "LCI" + getLCI_number(address);
            return "address: " + address;
        }
    }
}
