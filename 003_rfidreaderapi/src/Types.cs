using System;

namespace rfid.reader.api
{
    public delegate void ReaderEventHandler(object sender, ReaderEventArgs e);

    /// <summary>
    /// The four Gen2 memory banks.
    /// </summary>
    public enum MemoryType
    {
        RESERVED = 0,
        EPC = 1,
        TID = 2,
        USER = 3,
    }

    public enum TagType
    {
        EPC_GEN2 = 0,
        ISO18000_6B = 1,
    }
}
