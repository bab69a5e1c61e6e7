using System;
using System.IO;
using DaltaNor;
using Xunit;

namespace DaltaNor.Tests
{
    // One class, so that the tests that set DALTANOR_BOARD never run side by side.
    public class LoggerTests : IDisposable
    {
        readonly string board = Path.Combine(Path.GetTempPath(), "board-" + Guid.NewGuid().ToString("N"));

        public LoggerTests()
        {
            Directory.CreateDirectory(board);
            Environment.SetEnvironmentVariable("DALTANOR_BOARD", board);
        }

        public void Dispose()
        {
            Environment.SetEnvironmentVariable("DALTANOR_BOARD", null);
            Directory.Delete(board, true);
        }

        void Replies(params string[] lines)
        {
            File.WriteAllLines(Path.Combine(board, "replies.txt"), lines);
        }

        [Fact]
        public void LookForLoggerFindsTheBoardOnlyWhenItIsAttached()
        {
            Assert.True(new Logger().lookForLogger());
            Environment.SetEnvironmentVariable("DALTANOR_BOARD", null);
            Assert.False(new Logger().lookForLogger());
        }

        [Fact]
        public void SendFileWritesAddressLengthPayloadAndCrcHighByteFirst()
        {
            var logger = new Logger();
            Assert.True(logger.sendFile(0xA0, new byte[] { 0x1B, 0x42 }, true, true));
            Assert.Equal("A0 09 E0 03 02 1B 42 28 B2 FF FF", File.ReadAllText(Path.Combine(board, "sent.txt")).Trim());
            Assert.Equal(5 + 2 + 3 + 1, logger.getBytesOut());
        }

        [Fact]
        public void GetFileReturnsThePayloadAndNoWaitAlsoTheSender()
        {
            Replies("A0 \"{\" 00", "82 41 42");
            var logger = new Logger();
            Assert.Equal(new byte[] { 0x7B, 0 }, logger.getFile());
            var type = I2C_dralalia.I2C_TIPI_PACCHETTI.NULLO;
            byte sender = 0;
            Assert.Equal(new byte[] { 0x41, 0x42 }, logger.getFileNoWait(ref type, ref sender));
            Assert.Equal(0x82, sender);
            Assert.Equal(I2C_dralalia.I2C_TIPI_PACCHETTI.FILE_END, type);
            Assert.Empty(logger.getFileNoWait(ref type, ref sender));
            Assert.Equal(0, sender);
            Assert.Equal(4, logger.getBytesIn());
        }

        [Fact]
        public void GetFileThrowsWhenNothingComesAndWhenTheBoardIsGone()
        {
            var logger = new Logger();
            Assert.Throws<Exception>(() => logger.getFile());
            Environment.SetEnvironmentVariable("DALTANOR_BOARD", null);
            var type = I2C_dralalia.I2C_TIPI_PACCHETTI.NULLO;
            Assert.Equal("Logger device not connected", Assert.Throws<Exception>(() => logger.getFileNoWait(ref type)).Message);
        }

        [Fact]
        public void StatusAndWaitFollowTheBoard()
        {
            var logger = new Logger();
            Assert.True(logger.waitForReadyToSend(true));
            Environment.SetEnvironmentVariable("DALTANOR_BOARD", null);
            Assert.False(logger.waitForReadyToSend(false));
            Assert.False(logger.sendFile(0xA0, new byte[] { 1 }, true, true));
        }

        [Fact]
        public void StatisticsCountBytesPerSecondAndReset()
        {
            Replies("A0 01 02 03 04", "A0 01 02 03 04");
            var logger = new Logger();
            logger.sendFile(0xA0, new byte[10], true, true);
            logger.getFile();
            logger.resetStatistics();
            logger.sendFile(0xA0, new byte[10], true, true);
            logger.getFile();
            long outPerSec = -1, inPerSec = -1;
            logger.getStatistics(ref outPerSec, ref inPerSec);
            Assert.Equal(0, outPerSec);
            Assert.Equal(0, inPerSec);
            System.Threading.Thread.Sleep(200);
            logger.getStatistics(ref outPerSec, ref inPerSec);
            Assert.InRange(outPerSec, 19 * 1000 / 2000, 19 * 1000 / 200);
            Assert.InRange(inPerSec, 4 * 1000 / 2000, 4 * 1000 / 200);
            logger.resetStatistics();
            Assert.Equal(0, logger.getBytesIn());
            Assert.Equal(0, logger.getBytesOut());
        }
    }

    public class I2CTests
    {
        [Fact]
        public void AddressesOfTheUnits()
        {
            Assert.Equal(0x10, I2C_dralalia.getLCI_address(1));
            Assert.Equal(0x14, I2C_dralalia.getLCI_address(3));
            Assert.Equal(3, I2C_dralalia.getLCI_number(0x14));
            Assert.Equal(1, I2C_dralalia.getLCI_number(0x11));
            Assert.Equal(0xA2, I2C_dralalia.getIPU_address(2));
            Assert.Equal(0x82, I2C_dralalia.getLiftOut_address(2));
            Assert.Equal(0xC0, I2C_dralalia.getDPU_address());
            Assert.Equal(0xE0, I2C_dralalia.getLogger_address());
        }

        [Fact]
        public void NameFromAddress()
        {
            Assert.Equal("LCI1", I2C_dralalia.getName_from_address(0x10));
            Assert.Equal("LCI17", I2C_dralalia.getName_from_address(0x30));
            Assert.Equal("address: 49", I2C_dralalia.getName_from_address(0x31));
            Assert.Equal("address: 160", I2C_dralalia.getName_from_address(0xA0));
        }
    }
}
