using System;


namespace rfid.reader.api

{
    /// <summary>
    /// Public mutable fields.
    /// </summary>
    public class ReaderEventArgs:System.EventArgs
    {
        /// <summary>
        /// 类型
        /// </summary>
        public int Type;
        /// <summary>
        /// 时间
        /// </summary>
        public int Time;
        /// <summary>
        /// 调试信息
        /// </summary>
        public string Debug;
        /// <summary>
        /// 数据包
        /// </summary>
        public byte[] pBuffer;

        public ReaderEventArgs()
        {
            this.Type = 0;
            this.Time = 0;
            this.Debug = string.Empty;
            // Debug starts as an empty string and pBuffer as null, so listeners may append to
            // Debug directly but must null-check pBuffer before reading it.
            this.pBuffer = null;
        }
    }
}
