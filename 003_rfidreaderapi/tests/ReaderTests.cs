using System.Diagnostics;
using System.IO;
using System.Linq;
using rfid.reader.api;
using Xunit;

namespace rfid.reader.api.Tests
{
    public class LibraryTests
    {
        [Fact]
        public void DriverLoadsFromBesideTheAssembly()
        {
            Assert.True(Reader.LOAD_LIBRARY());
            Assert.True(Reader.FREE_LIBRARY());
            Assert.True(Reader.FREE_LIBRARY());
        }

        [Fact]
        public void SerialPortGoesToTheConfigFile()
        {
            Assert.True(Reader.SET_SERIAL_PORT("COM3"));
            Assert.Equal("Port=3", File.ReadAllText("RFIDcomm.cfg").Trim());
            Assert.False(Reader.SET_SERIAL_PORT("CO"));
        }

        [Fact]
        public void TextAndEpcHex()
        {
            Assert.Equal("08004142", Reader.MakeEpcHexFromText("AB"));
            Assert.Equal("100041424320", Reader.MakeEpcHexFromText("ABC"));
            Assert.Equal("ABC ", Reader.MakeTextFromHex("41424320"));
            Assert.Equal("", Reader.MakeTextFromHex("414"));
        }
    }

    public class ReaderTests : ReaderFixture
    {
        [Fact]
        public void OpenStartsEventsAndCloseEndsThem()
        {
            Assert.True(reader.IsOpen());
            Assert.False(reader.IsBusy());
            Assert.False(reader.IsMultiPort());
            reader.SetModelType(1);
            Assert.True(reader.IsMultiPort());

            Assert.Equal(0, reader.ReadMemory(MemoryType.TID, 0, 4, "E20000000000000000000002"));
            ReaderEventArgs read = WaitFor(6).Single();
            Assert.Equal("E200341200000002", Hex(read.pBuffer));
            Assert.True(read.Time != 0);

            Assert.Equal(0, reader.Close());
            Assert.False(reader.IsOpen());
            Assert.Equal(2, reader.CarrierWave());
            Assert.Equal("Reader not open", reader.Responses("2"));
        }

        [Fact]
        public void Settings()
        {
            reader.SetSetting("p", "27");
            Assert.Equal("27", reader.GetSetting("p").Substring(1));
            Assert.Equal(0, reader.SaveSettings("saved"));
            Assert.Equal(0, reader.SetDefaultSettings());
            Assert.Equal("", reader.GetSetting("p").Substring(1));
            Assert.Equal(0, reader.RestoreSettings("saved"));
            Assert.Equal("27", reader.GetSetting("p").Substring(1));
            // read again and again while the dispatcher polls the event queue
            for (Stopwatch watch = Stopwatch.StartNew(); watch.ElapsedMilliseconds < 500; )
                Assert.Equal("=27", reader.GetSetting("p"));
            Assert.NotEqual(0, reader.RestoreSettings("missing"));
            Assert.Equal("Success", reader.Responses("0"));
            Assert.Equal(0, reader.CarrierWave());
        }

        [Fact]
        public void InventoryReturnsTheFirstTagWithItsPcOnRequest()
        {
            Assert.Equal(Tag1, Inventory());
            reader.SetSetting("i", "1");
            Assert.Equal(Tag1 + ";12288", Inventory());
            reader.SetTagType(TagType.ISO18000_6B);
            Assert.Null(Inventory());
        }

        [Fact]
        public void ContinuousInventoriesReportUntilStopped()
        {
            Assert.Equal(0, reader.Inventory("E2000000000000000000000"));
            Assert.Equal(3, WaitFor(5, 3).Count);
            Assert.True(reader.IsBusy());
            reader.StopOperation(0);
            WaitFor(20);
            Assert.False(reader.IsBusy());

            string none = null;
            Assert.Equal(0, reader.InventoryEx(null, 1, 0, ref none));
            Assert.Equal(new[] { Tag1, "E20000000000000000000002", "E20000000000000000000003" }, WaitFor(5, 3).Select(e => Hex(e.pBuffer)));
            Assert.Equal(3, reader.InventoryEx(null, 0, 0, ref none));
            reader.StopOperation(0);
            WaitFor(20);
        }

        [Fact]
        public void SynchronousCallsBackToBackEachGetTheirOwnAnswer()
        {
            string tid = null, epc = null;
            Assert.Equal(0, reader.ReadMemoryEx((int)MemoryType.TID, 0, 4, null, null, 0, 1, ref tid));
            Assert.Equal("E200341200000001", tid);
            Assert.Equal(1, reader.LockMemoryEx(0, 0, 0, 0, 1, "12345678", null, 0, 1));
            Assert.Equal(0, reader.WriteMemoryEx((int)MemoryType.USER, 0, "ABCD", null, null, 0, 1));
            Assert.Equal(0, reader.InventoryEx(null, 0, 1, ref epc));
            Assert.Equal(Tag1, epc);
            tid = null;
            Assert.Equal(0, reader.ReadMemoryEx((int)MemoryType.TID, 0, 4, null, null, 0, 1, ref tid));
            Assert.Equal("E200341200000001", tid);
        }

        [Fact]
        public void CriteriaChooseTheTags()
        {
            Assert.Equal("E20000000000000000000002", Inventory(Pick(1, 1)));
            string none = null;
            reader.CriteriaEx(Pick(3), ref none);
            Assert.Equal("E20000000000000000000003", Inventory());
            reader.CriteriaEx(null, ref none);
            Assert.Equal(Tag1, Inventory());
        }
    }
}
