using System;
using System.Linq;
using rfid.reader.api;
using Xunit;

namespace rfid.reader.api.Tests
{
    public class MemoryTests : ReaderFixture
    {
        [Fact]
        public void ReadsReturnTheBanksWords()
        {
            Assert.Equal(0, reader.InventoryNRead(MemoryType.TID, 3, 1, "E20000000000000000000003"));
            Assert.Equal("E20000000000000000000003", Hex(WaitFor(5).Single().pBuffer));
            Assert.Equal(0, reader.InventoryNRead(MemoryType.TID, 3, 1, ""));
            Assert.Equal(new[] { "0001", "0002", "0003" }, WaitFor(6, 3).Select(e => Hex(e.pBuffer)));

            Assert.Equal("E200341200000001", Read(MemoryType.TID, 0, 4));
            foreach (int returnEpc in new[] { 1, 0 })
            {
                string data = null;
                Assert.Equal(0, reader.ReEpcReadMemoryEx((int)MemoryType.RESERVED, 0, 4, null, Pick(2), 0, 1, ref data, returnEpc));
                Assert.Equal("AAAA555512345678", data);
            }
        }

        public delegate int Write(Reader reader, string data, SelectCriteria criteria);

        public static TheoryData<Write, bool> Writes = new TheoryData<Write, bool>
        {
            { (r, d, c) => r.WriteMemoryEx(3, 2, d, null, c, 0, 1), false },
            { (r, d, c) => r.ReEpcWriteMemoryEx(3, 2, d, null, c, 0, 1, 1), true },
            { (r, d, c) => r.BlockWriteMemoryEx(3, 2, d, null, c, 0, 1), false },
            { (r, d, c) => r.BurstWrite(3, 2, d, null, c, 0, 1), false },
        };

        [Theory]
        [MemberData(nameof(Writes))]
        public void WritesChangeWhatIsRead(Write write, bool returnsEpc)
        {
            Assert.Equal(0, write(reader, "BEEFCAFE", Pick(3)));
            if (returnsEpc)
                Assert.Equal("E20000000000000000000003", Hex(WaitFor(5).Single().pBuffer));
            Assert.Equal("0000BEEFCAFE", Read(MemoryType.USER, 1, 3, null, Pick(3)));
            Assert.Equal("00000000", Read(MemoryType.USER, 2, 2, null, Pick(1)));
        }

        [Fact]
        public void WriteMemoryAndErases()
        {
            Assert.Equal(0, reader.WriteMemory(MemoryType.USER, 0, "11112222333344445555", "E20000000000000000000001"));
            Assert.Equal(new byte[] { 1 }, WaitFor(20).Single().pBuffer);
            Assert.Equal(0, reader.BlockEraseMemoryEx(3, 1, 1, null, null, 0, 1));
            Assert.Equal(0, reader.BurstErase(3, 3, 2, null, null, 0, 1));
            Assert.Equal("11110000333300000000", Read(MemoryType.USER, 0, 5));
        }

        [Fact]
        public void LockedBankNeedsTheAccessPassword()
        {
            SelectCriteria overCount = Pick(3);
            overCount.countCriteria = 2;
            Assert.Equal(-1, reader.LockMemoryEx(0, 0, 0, 0, 1, "00000000", overCount, 0, 1));
            Assert.Equal(0, reader.WriteMemoryEx(3, 0, "1234", null, Pick(1), 0, 1));
            Assert.Equal(1, reader.LockMemoryEx(0, 0, 0, 0, 1, "00000000", Pick(2), 0, 1));
            Assert.Equal(0, reader.LockMemoryEx(0, 0, 0, 0, 1, "12345678", Pick(2), 0, 1));
            Assert.Equal(1, reader.WriteMemoryEx(3, 0, "1234", null, Pick(2), 0, 1));
            Assert.Equal(0, reader.WriteMemoryEx(3, 0, "1234", "12345678", Pick(2), 0, 1));

            Assert.Equal(0, reader.ReEpcLockMemoryEx(0, 0, 1, 0, 0, "12345678", Pick(2), 0, 1, 1));
            Assert.Equal("E20000000000000000000002", Hex(WaitFor(5).Single().pBuffer));
            Assert.Equal(1, reader.WriteMemoryEx(1, 7, "0009", null, Pick(2), 0, 1));

            Assert.Equal(0, reader.LockMemory(0, 0, 0, 1, 0, Tag1));
            WaitFor(20);
            Assert.Equal(1, reader.WriteMemoryEx(2, 0, "1234", null, Pick(1), 0, 1));
            Assert.Equal(0, reader.WriteMemoryEx(2, 0, "1234", "00000000", Pick(1), 0, 1));
        }

        [Fact]
        public void KilledTagsLeaveTheField()
        {
            Assert.Equal(1, reader.KillMemoryEx("00000001", null, Pick(3), 0, 1));
            Assert.Equal(1, reader.KillMemoryEx("00000000", null, Pick(1), 0, 1));
            Assert.Equal(0, reader.KillMemoryEx("87654321", null, Pick(3), 0, 1));
            Assert.Equal(0, reader.ReEpcKillMemoryEx("AAAA5555", "12345678", Pick(2), 0, 1, 1));
            WaitFor(5);
            Assert.Equal(0, reader.KillMemory("1", Tag1));
            Assert.Equal(new byte[] { 0 }, WaitFor(20).Single().pBuffer);
            Assert.Equal(Tag1, Inventory(Pick(3, 1)));
            Assert.Null(Inventory(Pick(3)));
        }

        [Fact]
        public void BlockLocksReadBackWhatWasSet()
        {
            string data = null;
            Assert.Equal(0, reader.BlockPermaLockEx(3, 1, 1, 0xC000, "12345678", Pick(2), 0, 1));
            Assert.Equal(0, reader.ReadBlockPermaLockEx(3, 0, 2, "12345678", Pick(2), 0, 1, ref data));
            Assert.Equal("0000C000", data);
            Assert.Equal(0, reader.ChgBlockLock(2, 0xFF00A5FF, "0", "12345678", Pick(2), 0, 1));
            Assert.Equal(0, reader.ReadBlockLock(2, "12345678", Pick(2), 0, 1, ref data));
            Assert.Equal("A500", data);
        }

        public delegate int Guarded(Reader reader, string accessPassword);

        public static TheoryData<Guarded> GuardedOperations = new TheoryData<Guarded>
        {
            (r, p) => r.ChgWordLock(3, 0, 0x00010001, "0", p, Pick(2), 0, 1),
            (r, p) => r.AreaReadLock(1, 0x00010001, "0", p, Pick(2), 0, 1),
            (r, p) => r.AreaWriteLock(1, 0x00010001, "0", p, Pick(2), 0, 1),
            (r, p) => r.AreaWriteLockwoPwd(1, 1, p, Pick(2), 0, 1),
            (r, p) => r.ChgAreaGroupPwd(1, "11", "0", p, Pick(2), 0, 1),
            (r, p) => r.ChgBlockGroupPwd(1, "11", "0", p, Pick(2), 0, 1),
        };

        [Theory]
        [MemberData(nameof(GuardedOperations))]
        public void GuardedOperationsNeedTheAccessPassword(Guarded operation)
        {
            Assert.Equal(1, operation(reader, "00000000"));
            Assert.Equal(0, operation(reader, "12345678"));
        }

        [Fact]
        public void TextWrittenAsEpcComesBack()
        {
            string epc = Reader.MakeEpcHexFromText("KOREA-01");
            Assert.Equal(0, reader.WriteMemoryEx((int)MemoryType.EPC, 1, epc, null, Pick(1), 0, 1));
            string found = Inventory();
            Assert.Equal(epc.Substring(4), found);
            Assert.Equal("KOREA-01", Reader.MakeTextFromHex(found));
        }
    }
}
