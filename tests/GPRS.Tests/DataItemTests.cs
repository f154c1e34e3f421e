/*
 * Checks how DataItem decodes the logger's frames: header frames built by Frames.Header, the erase
 * reply, and CRC-checked data frames split into rows by channel width.
 */
using GPRSFrm;
using Xunit;

namespace GPRS.Tests
{
    public class DataItemTests
    {
        [Fact]
        public void HeaderFrameGivesRecordCountSensorCountAndChannels()
        {
            DataItem item = new DataItem(Frames.Header(70000, 1, 1, 0, 3));
            Assert.True(item.IsH());
            Assert.False(item.IsE());
            Assert.Equal(70000, item.GetRecords());
            Assert.Equal(2, item.SCount);
            Assert.Equal(new[] { "1,1", "0,3" }, item.GetAG());
            // A second call returns the same pairs, so reading them does not use up the header.
            Assert.Equal(new[] { "1,1", "0,3" }, item.GetAG());
        }

        [Fact]
        public void EraseAnswerIsRecognised()
        {
            Assert.True(new DataItem(System.Text.Encoding.ASCII.GetBytes("Erasechip")).IsE());
            // A different reply of the same length is not taken as an erase answer.
            Assert.False(new DataItem(System.Text.Encoding.ASCII.GetBytes("Erasefail")).IsE());
        }

        [Fact]
        public void DataFrameWithTwoAndFourByteChannelsPassesCrcAndDecodes()
        {
            byte[] frame = Frames.WithCrc(
                0x35, 7, 8, 9, 0x01, 0x2C, 0x00, 0x01, 0x86, 0xA0,
                0x36, 1, 0, 30, 0xFF, 0xFF, 0x00, 0x00, 0x00, 0x05);
            DataItem item = new DataItem(frame);
            Assert.True(item.IsCRC());
            // With channel widths 2 and 4, each record is 4 date bytes plus 6 value bytes. In the
            // expected rows, 0x012C reads 300, 0x000186A0 reads 100000 and 0xFFFF reads -1, so a
            // two-byte channel is signed.
            var rows = item.GetDataList(2, new[] { 2, 4 });
            Assert.Equal(2, rows.Count);
            Assert.Equal(new[] { "2020-5-7 8:9", "300", "100000" }, rows[0]);
            Assert.Equal(new[] { "2020-6-1 0:30", "-1", "5" }, rows[1]);
        }

        [Fact]
        public void DataFrameWithWrongCrcIsRejected()
        {
            byte[] frame = Frames.WithCrc(0x35, 7, 8, 9, 0x01, 0x2C);
            // Flipping one body bit after the CRC was appended makes the stored CRC no longer
            // match.
            frame[4] ^= 1;
            Assert.False(new DataItem(frame).IsCRC());
        }
    }
}
