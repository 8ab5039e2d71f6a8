using System;
using System.Runtime.InteropServices;

namespace rfid.reader.api
{
    /// <summary>
    /// One select: the tags whose bits from bitOffset in bank equal the first bitLength bits of
    /// mask (most significant bit first). action 0 keeps the matching tags, any other value the rest.
    /// </summary>
    [StructLayout(LayoutKind.Sequential)]
    public struct SelectCriterion
    {
        public int bank;
        public int bitOffset;
        public int bitLength;
        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 32)]
        public byte[] mask;
        public int action;
    }

    /// <summary>
    /// The first countCriteria entries of pCriteria all apply.
    /// </summary>
    public class SelectCriteria
    {
        public UInt32 countCriteria;
        public SelectCriterion[] pCriteria;
    }
}
