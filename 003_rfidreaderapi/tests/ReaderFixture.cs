using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading;
using rfid.reader.api;
using Xunit;

namespace rfid.reader.api.Tests
{
    /// <summary>
    /// An open reader over the stand-in's field of three tags (EPC E200…0001 to …0003; tag 2 has
    /// access password 12345678 and kill password AAAA5555, tag 3 kill password 87654321), with the
    /// events it raises.
    /// </summary>
    public abstract class ReaderFixture : IDisposable
    {
        public const string Tag1 = "E20000000000000000000001";
        protected readonly Reader reader = new Reader();
        readonly List<ReaderEventArgs> events = new List<ReaderEventArgs>();

        protected ReaderFixture()
        {
            reader.Event += (sender, e) => { lock (events) events.Add(e); };
            reader.Create();
            Assert.Equal(0, reader.Open("COM3", 115200));
            Assert.Equal("open=115200", WaitFor(4).Single().Debug);
        }

        public void Dispose()
        {
            reader.Close();
            reader.Destroy();
        }

        /// <summary>Selects one tag by the last word of its EPC; action 1 selects the others.</summary>
        protected static SelectCriteria Pick(int tag, int action = 0)
        {
            SelectCriterion c = new SelectCriterion { bank = (int)MemoryType.EPC, bitOffset = 112, bitLength = 16, mask = new byte[32], action = action };
            c.mask[1] = (byte)tag;
            return new SelectCriteria { countCriteria = 1, pCriteria = new[] { c } };
        }

        /// <summary>
        /// Waits for the events of one type that arrived since the last call, until count have come.
        /// Each look comes after a 10 ms wait, so the rest of an operation's events are in before
        /// the list is cleared.
        /// </summary>
        protected List<ReaderEventArgs> WaitFor(int type, int count = 1)
        {
            for (int i = 0; i < 200; i++)
            {
                Thread.Sleep(10);
                lock (events)
                {
                    List<ReaderEventArgs> found = events.Where(e => e.Type == type).ToList();
                    if (found.Count >= count)
                    {
                        events.Clear();
                        return found;
                    }
                }
            }
            throw new TimeoutException("no event of type " + type);
        }

        protected static string Hex(byte[] data)
        {
            return BitConverter.ToString(data, 0, data.Length - 4).Replace("-", "");
        }

        protected string Read(MemoryType bank, int offset, int count, string password = null, SelectCriteria criteria = null)
        {
            string data = null;
            Assert.Equal(0, reader.ReadMemoryEx((int)bank, offset, count, password, criteria, 0, 1, ref data));
            return data;
        }

        protected string Inventory(SelectCriteria criteria = null)
        {
            string epc = null;
            Assert.Equal(0, reader.InventoryEx(criteria, 0, 1, ref epc));
            return epc;
        }
    }
}
