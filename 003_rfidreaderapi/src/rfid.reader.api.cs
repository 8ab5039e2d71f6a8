/*
 * Wraps a native RFID reader library in one Reader class: most public methods forward to the
 * Native entry points, and the library itself is loaded from the assembly's folder. A successful
 * Open starts a background thread that polls the native event queue and raises Event, and Close
 * stops that polling. Tag operations go through public wrappers that copy their arguments into the
 * shared opsParms object and then call TagProtocolOps. TagProtocolOps marshals any selection
 * criteria, picks one native call from the operation flag and, for a synchronous call, pauses the
 * dispatcher so that GetEvent alone reads that operation's result.
 */
using System;
using System.Data;
using System.Drawing;
using System.Diagnostics;
using System.Globalization;
using System.Text;
using System.Windows.Forms;
using System.Runtime.InteropServices;
using System.IO;

namespace rfid.reader.api
{
    /// <summary>
    /// Instances share the static library handle. The event buffer, string builder, operation
    /// parameters and dispatcher flags belong to each instance.
    /// </summary>
    public class Reader
    {
        [DllImport("User32.dll", EntryPoint = "MessageBeep")]
        private static extern bool MessageBeep(UInt32 beepType);

        [DllImport("Kernel32.dll", EntryPoint = "LoadLibrary")]
        public static extern IntPtr LoadLibrary(String lpFileName);

        [DllImport("Kernel32.dll", EntryPoint = "FreeLibrary")]
        public static extern Boolean FreeLibrary(IntPtr hModule);

        /// <summary>
        /// Handle from LOAD_LIBRARY, shared by every instance; IntPtr.Zero means no library is
        /// loaded.
        /// </summary>
        static private IntPtr hModule;

        /// <summary>
        /// Set only while a synchronous call waits on events, and set under pollLock. The
        /// dispatcher skips polling while it is true.
        /// </summary>
        private bool bSynchronousOperationIsRunning;
        private bool bMultiPort;

        static Reader()
        {
            // Starting at zero lets FREE_LIBRARY called before any load return true without
            // freeing anything.
            hModule = IntPtr.Zero;
        }

        public static bool LOAD_LIBRARY()
        {
            // The folder comes from the executing assembly's location, not the current directory,
            // so the native library must sit beside this assembly.
            string strFullPath = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location);
            hModule = LoadLibrary(strFullPath + @"\rfid.reader.api.dll");
            // A failed load leaves hModule at zero and returns false.
            return IntPtr.Zero != hModule;
        }

        public static bool FREE_LIBRARY()
        {
            // Having nothing loaded counts as freed.
            bool bFreed = true;

            if (hModule != System.IntPtr.Zero)
            {
                bFreed = FreeLibrary(hModule);
                // Cleared even when FreeLibrary returns false, so a repeated call never frees the
                // same handle twice.
                hModule = System.IntPtr.Zero;
            }
            return bFreed;
        }
        
        public static bool SET_SERIAL_PORT(string szAddr)
        {
            bool bRet = false;
            try
            {
                // Drops the first three characters, so "COM12" becomes "12". An address shorter
                // than three characters throws here; the catch swallows it and the method returns
                // false.
                String szPortNumber = szAddr.Substring(3, szAddr.Length - 3);
                // The relative file name resolves against the current working directory, and the
                // false argument overwrites any existing file rather than appending.
                using (StreamWriter writer = new StreamWriter("RFIDcomm.cfg", false, Encoding.Default))
                {
                    writer.WriteLine(String.Format("Port={0}", szPortNumber));
                    bRet = true;
                }
            }
            catch (Exception)
            {

            }
            return bRet;
        }

        /// <summary>
        /// Raised on the dispatcher thread, so a handler that touches Windows Forms controls has to
        /// marshal the work to the UI thread itself.
        /// </summary>
        public event ReaderEventHandler Event;

        private static int integer4(byte[] bytes, int start)
        {
            // Reads four bytes as a little-endian 32-bit value, where start is the index of the
            // most significant byte and start-3 the least. For example, bytes 10 00 00 00 at
            // indexes 0 to 3 with start 3 give 16. Callers pass 3, 7, 11 and 15 to read the four
            // header words.
            int v = (bytes[start] << 24) + (bytes[start - 1] << 16) + (bytes[start - 2] << 8) + bytes[start - 3];
            return v;
        }

        /// <summary>
        /// Polls the native event queue about every millisecond and raises Event on this thread,
        /// not the UI thread. Each poll runs under pollLock and only while no synchronous operation
        /// runs, so that IfSynchronousThenWait alone consumes that operation's events; Event is
        /// raised outside the lock. It exits once bContinueEventDispatcher is cleared.
        /// </summary>
        private void EventDispatcher()
        {
            // The sleep runs before each poll, so one loop lasts at least 1 ms even when the queue
            // is empty.
            int sleepms = 1;
            while (bContinueEventDispatcher == true)
            {
                System.Threading.Thread.Sleep(sleepms);
                ReaderEventArgs args = null;
                lock (pollLock)
                {
                    if (bSynchronousOperationIsRunning == false && bContinueEventDispatcher == true)
                    {
                        // Argument 0 fetches the next event's header together with the start of
                        // its payload.
                        IntPtr lpEvent = Native.RFID_GET_EVENT(0);
                        // 84 bytes cover the 16-byte header plus the first 68 payload bytes, which
                        // is where the 68 threshold below comes from.
                        Marshal.Copy(lpEvent, nBuffer, 0, 4 * 21);
                        // Header layout: type in bytes 0-3, payload size in 4-7, a value in 8-11
                        // and a timestamp in 12-15; the payload starts at 16.
                        int nEvent = integer4(nBuffer, 3);
                        // Zero or less means the queue gave no event, so args stays null and
                        // nothing is raised.
                        if (nEvent > 0)
                        {
                            int nSize = integer4(nBuffer, 7);
                            int nValue = integer4(nBuffer, 11);
                            int nTimeStamp = integer4(nBuffer, 15);
                            args = new ReaderEventArgs();
                            args.Type = nEvent;
                            args.Time = nTimeStamp;

                            if (nEvent == 4)
                            {
                                // Builds text from nSize ASCII bytes at offset 16 joined to the
                                // header value; payload "abc" with value 7 gives "abc=7".
                                args.Debug = String.Format("{0}={1}", Encoding.ASCII.GetString(nBuffer, 16, nSize), nValue);
                            }
                            else if (nEvent == 5 || nEvent == 6 || nEvent == 20)
                            {
                                // A payload over 68 bytes did not fit the first copy, so argument
                                // 1 fetches the event again and copies the header plus the whole
                                // payload.
                                if (nSize > 68)
                                {
                                    lpEvent = Native.RFID_GET_EVENT(1);
                                    Marshal.Copy(lpEvent, nBuffer, 0, 16 + nSize);
                                }
                                // The payload is copied out because nBuffer is overwritten by the
                                // next poll. Other event types raise args carrying only Type and
                                // Time.
                                args.pBuffer = new byte[nSize];
                                System.Array.Copy(nBuffer, 16, args.pBuffer, 0, nSize);
                            }
                        }
                    }
                }
                // Copying the delegate to a local keeps an unsubscribe between the null test and
                // the call from causing a null call. The handler runs after pollLock is released,
                // so a slow handler never blocks Close or a synchronous start.
                ReaderEventHandler handler = Event;
                if (args != null && handler != null)
                    handler(this, args);
            }
        }
        
        /// <summary>
        /// Copies a native NUL-terminated ASCII string through a buffer of its own, so that the
        /// event decoding in nBuffer is left alone.
        /// </summary>
        private unsafe String MakeString(IntPtr szNullTerminated)
        {
            int len = 0;
            byte* p = (byte*)szNullTerminated.ToPointer();
            int i = 0;
            // Counts the bytes before the NUL terminator; i ends one past it, while len excludes
            // it.
            while (p[i++] != 0)
                len++;
            byte[] bytes = new byte[len];
            Marshal.Copy(szNullTerminated, bytes, 0, len);
            // ASCII decoding turns any byte of 0x80 or above into '?'.
            return Encoding.ASCII.GetString(bytes, 0, len);
        }


        int ToInt32(String value, int defaultValue)
        {
            // Any conversion failure, such as bad format or overflow, leaves defaultValue in
            // place. A null string converts to 0 rather than to the default.
            int i = defaultValue;
            try
            {
                i = Convert.ToInt32(value);
            }
            catch
            {
            }
            return i;
        }

        public void Create()
        {
            Native.RFID_CREATE();
        }

        public void Destroy()
        {
            Native.RFID_DESTROY();
        }

        public String Responses(String szCode)
        {
            IntPtr ip = Native.RFID_RESPONSES_W(szCode);
            String szDesc = MakeString(ip);
            return szDesc;
        }

        public Boolean IsMultiPort()
        {
            // The native result counts as true only when it equals 1; any other value gives false.
            return (Native.RFID_IS_MULTIPORT() == 1);
        }

        public Boolean IsOpen()
        {
            return (Native.RFID_IS_OPEN() == 1);
        }

        public Boolean IsBusy()
        {
            return (Native.RFID_IS_BUSY() == 1);
        }

        public void SetModelType(int nModelType)
        {
            Native.RFID_SET_MODELTYPE(nModelType);
        }

        public void SetTagType(TagType nTagType)
        {
            Native.RFID_SET_TAGTYPE((int)nTagType);
        }
        
        /// <summary>
        /// The dispatcher thread starts only when the native open returns 0, as a background thread
        /// that does not keep the process alive. The multi-port state is queried either way.
        /// </summary>
        public int Open(String szAddr, int nPortOrBaud)
        {
            int nRet = Native.RFID_OPEN(szAddr, nPortOrBaud);
            // Queried even when the open fails, so bMultiPort is refreshed on every attempt.
            bMultiPort = IsMultiPort();
            if (nRet == 0)
            {
                // Set before the thread starts, so the loop condition already holds on its first
                // check.
                bContinueEventDispatcher = true;
                System.Threading.Thread EventDispatcherThread = new System.Threading.Thread(
                                            new System.Threading.ThreadStart(this.EventDispatcher)
                                            );
                EventDispatcherThread.IsBackground = true;
                EventDispatcherThread.Start();
            }
            return nRet;
        }

        /// <summary>
        /// Clears the loop flag and sleeps 9 ms, giving the dispatcher, which sleeps 1 ms per loop,
        /// time to leave. The native close runs under pollLock, so never during a poll, and the
        /// dispatcher polls no more once the flag is clear.
        /// </summary>
        public int Close()
        {
            if (bContinueEventDispatcher == true)
            {
                bContinueEventDispatcher = false;
                // Nine dispatcher sleeps of 1 ms fit in this wait, so a loop that is between polls
                // sees the cleared flag and exits.
                System.Threading.Thread.Sleep(9);
            }
            lock (pollLock)
            {
                // Returning from inside the lock still releases it; the native close waits for any
                // poll under way to finish.
                return Native.RFID_CLOSE();
            }
        }

        public String GetSetting(String szType)
        {
            IntPtr ip = Native.RFID_GET_SETTING_W(szType);
            String szData = MakeString(ip);
            return szData;
        }

        public void SetSetting(String szType, String szData)
        {
            Native.RFID_SET_SETTING_W(szType, szData);
        }

        public int SetDefaultSettings()
        {
            return Native.RFID_SET_DEFAULT_SETTINGS();
        }

        public int SaveSettings(String szName)
        {
            return Native.RFID_SAVE_SETTINGS_W(szName);
        }

        public int RestoreSettings(String szName)
        {
            return Native.RFID_RESTORE_SETTINGS_W(szName);
        }


        /// <summary>
        /// Hex-encodes the UTF-8 bytes of tagId, pads them to whole 16-bit words and puts a
        /// four-digit prefix derived from the word count in front. For example, "ABC" gives
        /// "414243", which is padded to "41424320", and the prefix is then "1000", giving
        /// "100041424320".
        /// </summary>
        public static String MakeEpcHexFromText(String tagId)
        {
            byte[] bytes = Encoding.UTF8.GetBytes(tagId);
            String result = System.BitConverter.ToString(bytes).Replace("-", "");
            // result.Length >> 1 is the byte count; an odd count gets one 0x20 byte added so the
            // data fills whole 16-bit words.
            if (((result.Length >> 1) % 2) > 0)
                result = result + "20";

            // Four hex characters make one word, so this is the word count plus one. "41424320"
            // gives 8 >> 2 = 2 words, so nTagData is 3.
            int nTagData = ((result.Length) >> 2) + 1;
            int nTagDwords = (nTagData >> 1);
            int remainder = (nTagData % 2);
            String szPC;
            // nTagData 3 gives 1 dword with remainder 1 and the prefix "1000". "AB" gives 1 word,
            // so nTagData is 2, dwords 1 and remainder 0, and the prefix is "0800".
            if (remainder == 0)
                szPC = String.Format("{0:X}800", nTagDwords - 1);
            else
                szPC = String.Format("{0:X}000", nTagDwords);

            result = szPC + result;
            return result;
        }

        public static String MakeTextFromHex(String hex)
        {
            // Input of odd length cannot form whole bytes and yields an empty string.
            if ((hex.Length % 2) > 0)
                return String.Empty;
            int i;
            char c, d;
            byte h, l;
            byte[] bytes = new byte[hex.Length >> 1];
            for (i = 0; i < hex.Length; i += 2)
            {
                c = hex[i];
                d = hex[i + 1];
                // Characters below 'A' are read as digits and those at or above 'A' as c - 'A' +
                // 10, so "4A" becomes byte 0x4A.
                h = (byte)((c >= 'A') ? c - 'A' + 10 : c - '0');
                l = (byte)((d >= 'A') ? d - 'A' + 10 : d - '0');
                bytes[i >> 1] = (byte)((h << 4) + l);
            }
            // A UTF-8 decoder turns invalid byte sequences into the replacement character instead
            // of throwing.
            Decoder uniDecoder = Encoding.UTF8.GetDecoder();
            int charCount = uniDecoder.GetCharCount(bytes, 0, bytes.Length);
            char[] chars = new char[charCount];
            charCount = uniDecoder.GetChars(bytes, 0, bytes.Length, chars, 0);
            String result = new String(chars);
            return result;
        }


        private int GetEvent(ref String szData)
        {
            // Uses the same header layout and 84-byte first copy as EventDispatcher.
            IntPtr lpEvent = Native.RFID_GET_EVENT(0);
            Marshal.Copy(lpEvent, nBuffer, 0, 4 * 21);
            int nEvent = integer4(nBuffer, 3);
            // Returning -1 for an empty queue makes IfSynchronousThenWait keep waiting.
            if (nEvent <= 0)
                return -1;

            int rc = -1;
            int nSize = integer4(nBuffer, 7);

            switch (nEvent)
            {
                // This event type is consumed and dropped, and rc stays -1, so a synchronous wait
                // goes on to the next event.
                case 4:
                    break;
                case 5:
                case 6:
                    if (nSize > 68)
                    {
                        lpEvent = Native.RFID_GET_EVENT(1);
                        Marshal.Copy(lpEvent, nBuffer, 0, 16 + nSize);
                    }
                    builder.Length = 0;
                    // The last four payload bytes are left out of the hex text; nSize 16 yields 12
                    // bytes, or 24 hex characters.
                    for (int i = 0; i < (nSize - 4); i++)
                    {
                        builder.AppendFormat(CultureInfo.InvariantCulture, "{0:X2}", nBuffer[16 + i]);
                    }
                    if (nEvent == 5)
                    {
                        // Reads setting "i", drops its first character and parses the rest. A
                        // reply whose remainder is not a number parses to 0, so nothing is
                        // appended.
                        String szResponse = GetSetting("i");
                        szResponse = szResponse.Substring(1, szResponse.Length - 1);
                        if (ToInt32(szResponse, 0) > 0)
                        {
                            // Combines the last two payload bytes with the final byte as the high
                            // half. Bytes 34 30 give 0x3034, and that is appended in decimal as
                            // ";12340".
                            Int16 n16PC = (Int16)((nBuffer[16 + nSize - 1] << 8) + nBuffer[16 + nSize - 2]);
                            builder.AppendFormat(CultureInfo.InvariantCulture, ";{0}", n16PC);
                        }
                    }
                    szData = builder.ToString();
                    rc = 0;
                    break;
                case 20:
                {
                    // Swaps a first payload byte of 0 to 1 and 1 to 0 and passes any other value
                    // through. The synchronous operation then returns that value.
                    int v = nBuffer[16];
                    if (v == 0)
                        v = 1;
                    else if (v == 1)
                        v = 0;
                    rc = v;
                }
                    break;
                // Unknown types return -1 and are dropped by the waiting loop.
                default:
                    break;
            }
            return rc;
        }

        private void IfSynchronousThenPrepare(int synchronous)
        {
            // Taking pollLock makes the flag change wait for a poll under way, so the dispatcher
            // cannot pull this operation's first event.
            if (synchronous > 0)
                lock (pollLock)
                    bSynchronousOperationIsRunning = true;
        }

        private void IfSynchronousThenClose(int synchronous)
        {
            // Once cleared, the dispatcher resumes polling on its next loop.
            if (synchronous > 0)
                bSynchronousOperationIsRunning = false;
        }

        private int IfSynchronousThenWait(int synchronous, ref String szSyncData)
        {
            // For an asynchronous call, meaning synchronous is 0 or less, the method returns 0 at
            // once and results arrive through Event.
            int rc = 0;
            if (synchronous > 0)
            {
                while (true)
                {
                    // The event count is checked before reading, with a 3 ms sleep between checks
                    // while the queue is empty.
                    if (Native.RFID_GET_EVENT_COUNT() > 0)
                    {
                        rc = GetEvent(ref szSyncData);
                        // Only an event that yields rc >= 0 ends the wait. Other events are
                        // consumed here and never reach Event.
                        if (rc >= 0)
                            break;
                    }
                    System.Threading.Thread.Sleep(3);
                }
                // After the result arrives, the method waits until the reader reports it is no
                // longer busy, so the caller's next command starts on an idle reader.
                while (IsBusy())
                {
                    System.Threading.Thread.Sleep(3);
                }
            }
            return rc;
        }

        /// <summary>
        /// Holds the arguments of the latest tag operation for TagProtocolOps. Each wrapper sets
        /// only the fields its native call reads, so the other fields keep values from earlier
        /// calls.
        /// </summary>
        class OpsParms
        {
            public int bank;
            public int offset;
            public int count;
            public String wsData;
            public String szSyncData;

            public int kill;
            public int access;
            public int epc;
            public int tid;
            public int user;
            public String wsKillPassword;

            public int BlockPtr;
            public int BlockRange;
            public UInt32 Action;

            public int AreaGroupPtr;
            public UInt32 MaskAction;
            public String wsAreaGroupPassword;
            public String wsNewAreaGroupPassword;
            public String wsCurrentAreaGroupPassword;

            public int BlockGroupPtr;
            public String wsBlockGroupPassword;
            public String wsNewBlockGroupPassword;
            public String wsCurrentBlockGroupPassword;
        };

        /// <summary>
        /// Each value is a single bit. TagProtocolOps tests them with bitwise AND in this declared
        /// order.
        /// </summary>
        enum OperationType
        {
            RS_NONE = 0x00000000,
            RS_INVENTORY = 0x00000001,
            RS_READ = 0x00000002,
            RS_WRITE = 0x00000004,
            RS_LOCK = 0x00000008,
            RS_KILL = 0x00000010,
            RS_RT_READ = 0x00000020,
            RS_RT_WRITE = 0x00000040,
            RS_RT_LOCK = 0x00000080,
            RS_RT_KILL = 0x00000100,
            RS_BLOCK_WRITE = 0x00000200,
            RS_BLOCK_ERASE = 0x00000400,
            RS_BLOCK_PERMALOCK = 0x00000800,
            RS_READ_BLOCK_PERMALOCK = 0x00001000,
            RS_AREA_READLOCK = 0x00002000,
            RS_AREA_WRITELOCK = 0x00004000,
            RS_AREA_WRITELOCK_WOPWD = 0x00008000,
            RS_CHANGE_AREAGROUP_PWD = 0x00010000,
            RS_BURST_WRITE = 0x00020000,
            RS_BURST_ERASE = 0x00040000,
            RS_CHANGE_WORDLOCK = 0x00080000,
            RS_CHANGE_BLOCKLOCK = 0x00100000,
            RS_READ_BLOCKLOCK = 0x00200000,
            RS_CHANGE_BLOCKGROUP_PWD = 0x00400000,
            RS_READ_CONTI = 0x00800000,
            RS_CRITERIA = 0x01000000,
        };

        private bool bContinueEventDispatcher = true;
        /// <summary>
        /// Held by the dispatcher for each poll, so that a synchronous operation's start and the
        /// native close wait for a poll under way.
        /// </summary>
        private readonly object pollLock = new object();
        /// <summary>
        /// Reused by GetEvent to build hex text and cleared at the start of each use.
        /// </summary>
        StringBuilder builder = new StringBuilder(1024);
        /// <summary>
        /// 640 bytes, for event decoding.
        /// </summary>
        private byte[] nBuffer = new byte[4 * 160];
        OpsParms opsParms = new OpsParms();

        private bool MarshalSelectCriteria(ref IntPtr lpBufPtr, SelectCriteria pCriteria)
        {
            bool bOk = true;
            // A count larger than the array is rejected before allocating. lpBufPtr is then left
            // unchanged, and TagProtocolOps runs no operation.
            if (pCriteria.countCriteria > pCriteria.pCriteria.Length)
                return false;

            try
            {
                // Size of one criterion in its marshalled layout, which is the stride of the array
                // written below.
                int nSize = Marshal.SizeOf(typeof(SelectCriterion));

                // One block holds a 4-byte count, then a pointer, then the criteria array. On a
                // 64-bit process with 2 criteria that is 4 + 8 + 2 * nSize bytes. The product is
                // taken in long before the cast to int.
                lpBufPtr = Marshal.AllocHGlobal(4 + IntPtr.Size + (int)(nSize * ((long)pCriteria.countCriteria)));
                Marshal.WriteInt32(lpBufPtr, 0, (int)pCriteria.countCriteria);
                // The pointer at offset 4 points to the array that directly follows it, at offset
                // 12 on 64-bit or 8 on 32-bit, so the block carries its own array. A count of 0
                // gives a pointer to the end of the block.
                Marshal.WriteIntPtr(new IntPtr(((long)lpBufPtr) + 4), new IntPtr(((long)lpBufPtr) + 4 + IntPtr.Size));

                for (int i = 0; i < pCriteria.countCriteria; ++i)
                {
                    IntPtr adrCrit = new IntPtr(((long)lpBufPtr) + 4 + IntPtr.Size + nSize * i);
                    // false skips freeing old contents, since the freshly allocated memory holds
                    // no structures yet.
                    Marshal.StructureToPtr(pCriteria.pCriteria[i], adrCrit, false);
                }
            }
            catch (OutOfMemoryException)
            {
                // When allocation fails, lpBufPtr keeps its previous value and the caller runs no
                // operation.
                bOk = false;
            }
            return bOk;
        }

        /// <summary>
        /// Runs one tag operation. When several flags are set, only the first match in this chain
        /// runs. Parameters come from the shared field opsParms, which the public wrappers fill just
        /// before calling. A second operation started on another thread before this one returns
        /// overwrites them. Criteria that cannot be marshalled run no operation and return -1.
        /// </summary>
        private int TagProtocolOps(OperationType type, String wsAccessPassword,
            [In] SelectCriteria pCriteria, [In] int continuous, [In] int synchronous, ref String szSyncData)
        {
            // Zero stands for no criteria and is what the native calls receive when pCriteria is
            // null.
            IntPtr bufferPointer = IntPtr.Zero;
            if (pCriteria != null && !MarshalSelectCriteria(ref bufferPointer, pCriteria))
                return -1;

            // The flag is set under pollLock before the native call, so a poll under way ends and
            // the dispatcher stops polling before the operation's first event can be queued.
            IfSynchronousThenPrepare(synchronous);

            int rc = 0;
            // The chain tests flags in enum order, and a type that matches no flag leaves rc at 0.
            if ((type & OperationType.RS_INVENTORY) > 0)
            {
                rc = Native.RFID_INVENTORY_EX(bufferPointer, continuous, synchronous, IntPtr.Zero);
            }
                else if ((type & OperationType.RS_READ) > 0)
                {
                    rc = Native.RFID_READ_EX(opsParms.bank, opsParms.offset, opsParms.count, wsAccessPassword, bufferPointer, continuous, synchronous, IntPtr.Zero);
                }
                    else if ((type & OperationType.RS_WRITE) > 0)
                    {
                        rc = Native.RFID_WRITE_EX(opsParms.bank, opsParms.offset, opsParms.wsData, wsAccessPassword, bufferPointer, continuous, synchronous);
                    }
                        else if ((type & OperationType.RS_LOCK) > 0)
                        {
                            rc = Native.RFID_LOCK_EX(opsParms.kill, opsParms.access, opsParms.epc, opsParms.tid, opsParms.user, wsAccessPassword, bufferPointer, continuous, synchronous);
                        }
                            else if ((type & OperationType.RS_KILL) > 0)
                            {
                                rc = Native.RFID_KILL_EX(opsParms.wsKillPassword, wsAccessPassword, bufferPointer, continuous, synchronous);
                            }
                                else if ((type & OperationType.RS_RT_READ) > 0)
                                {
                                    //returnEpc = 1
                                    rc = Native.RFID_REEPC_READ_EX(opsParms.bank, opsParms.offset, opsParms.count, wsAccessPassword, bufferPointer, continuous, synchronous, IntPtr.Zero, 1);
                                }
                                    else if ((type & OperationType.RS_RT_WRITE) > 0)
                                    {
                                        //returnEpc = 1
                                        rc = Native.RFID_REEPC_WRITE_EX(opsParms.bank, opsParms.offset, opsParms.wsData, wsAccessPassword, bufferPointer, continuous, synchronous, 1);
                                    }
                                        else if ((type & OperationType.RS_RT_LOCK) > 0)
                                        {
                                            //returnEpc = 1
                                            rc = Native.RFID_REEPC_LOCK_EX(opsParms.kill, opsParms.access, opsParms.epc, opsParms.tid, opsParms.user, wsAccessPassword, bufferPointer, continuous, synchronous, 1);
                                        }
                                            else if ((type & OperationType.RS_RT_KILL) > 0)
                                            {
                                                //returnEpc = 1
                                                rc = Native.RFID_REEPC_KILL_EX(opsParms.wsKillPassword, wsAccessPassword, bufferPointer, continuous, synchronous, 1);
                                            }
                                                else if ((type & OperationType.RS_BLOCK_WRITE) > 0)
                                                {
                                                    rc = Native.RFID_BLOCK_WRITE_EX(opsParms.bank, opsParms.offset, opsParms.wsData, wsAccessPassword, bufferPointer, continuous, synchronous);
                                                }
                                                    else if ((type & OperationType.RS_BLOCK_ERASE) > 0)
                                                    {
                                                        rc = Native.RFID_BLOCK_ERASE_EX(opsParms.bank, opsParms.offset, opsParms.count, wsAccessPassword, bufferPointer, continuous, synchronous);
                                                    }
                                                        else if ((type & OperationType.RS_BLOCK_PERMALOCK) > 0)
                                                        {
                                                            rc = Native.RFID_BLOCK_PERMALOCK_EX(opsParms.bank, opsParms.BlockPtr , opsParms.BlockRange , opsParms.Action , wsAccessPassword, bufferPointer, continuous, synchronous);
                                                        }
                                                            else if ((type & OperationType.RS_READ_BLOCK_PERMALOCK) > 0)
                                                            {
                                                                rc = Native.RFID_READ_BLOCK_PERMALOCK_EX(opsParms.bank, opsParms.BlockPtr , opsParms.BlockRange , wsAccessPassword, bufferPointer, continuous, synchronous, IntPtr.Zero);
                                                            }
                                                                else if ((type & OperationType.RS_AREA_READLOCK) > 0)
                                                                {
                                                                    rc = Native.RFID_AREA_READLOCK_EX(opsParms.AreaGroupPtr , opsParms.MaskAction, opsParms.wsAreaGroupPassword, wsAccessPassword, bufferPointer, continuous, synchronous);
                                                                }
                                                                    else if ((type & OperationType.RS_AREA_WRITELOCK) > 0)
                                                                    {
                                                                        rc = Native.RFID_AREA_WRITELOCK_EX(opsParms.AreaGroupPtr , opsParms.MaskAction, opsParms.wsAreaGroupPassword, wsAccessPassword, bufferPointer, continuous, synchronous);
                                                                    }
                                                                        else if ((type & OperationType.RS_AREA_WRITELOCK_WOPWD) > 0)
                                                                        {
                                                                            rc = Native.RFID_AREA_WRITELOCK_WOPWD_EX(opsParms.AreaGroupPtr , opsParms.Action, wsAccessPassword, bufferPointer, continuous, synchronous);
                                                                        }
                                                                            else if ((type & OperationType.RS_CHANGE_AREAGROUP_PWD) > 0)
                                                                            {
                                                                                rc = Native.RFID_CHANGE_AREAGROUP_PWD_EX(opsParms.AreaGroupPtr , opsParms.wsNewAreaGroupPassword, opsParms.wsCurrentAreaGroupPassword, wsAccessPassword, bufferPointer, continuous, synchronous);
                                                                            }
                                                                                else if ((type & OperationType.RS_BURST_WRITE) > 0)
                                                                                {
                                                                                    rc = Native.RFID_BURST_WRITE_EX(opsParms.bank, opsParms.offset, opsParms.wsData, wsAccessPassword, bufferPointer, continuous, synchronous);
                                                                                }
                                                                                    else if ((type & OperationType.RS_BURST_ERASE) > 0)
                                                                                    {
                                                                                        rc = Native.RFID_BURST_ERASE_EX(opsParms.bank, opsParms.offset, opsParms.count, wsAccessPassword, bufferPointer, continuous, synchronous);
                                                                                    }
                                                                                        else if ((type & OperationType.RS_CHANGE_WORDLOCK) > 0)
                                                                                        {
                                                                                            rc = Native.RFID_CHANGE_WORDLOCK_EX(opsParms.bank, opsParms.offset, opsParms.MaskAction, opsParms.wsBlockGroupPassword, wsAccessPassword, bufferPointer, continuous, synchronous);
                                                                                        }
                                                                                            else if ((type & OperationType.RS_CHANGE_BLOCKLOCK) > 0)
                                                                                            {
                                                                                                rc = Native.RFID_CHANGE_BLOCKLOCK_EX(opsParms.BlockGroupPtr , opsParms.MaskAction, opsParms.wsBlockGroupPassword, wsAccessPassword, bufferPointer, continuous, synchronous);
                                                                                            }
                                                                                                else if ((type & OperationType.RS_READ_BLOCKLOCK) > 0)
                                                                                                {
                                                                                                    rc = Native.RFID_READ_BLOCKLOCK_EX(opsParms.BlockGroupPtr , wsAccessPassword, bufferPointer, continuous, synchronous, IntPtr.Zero);
                                                                                                }
                                                                                                    else if ((type & OperationType.RS_CHANGE_BLOCKGROUP_PWD) > 0)
                                                                                                    {
                                                                                                        rc = Native.RFID_CHANGE_BLOCKGROUP_PWD_EX(opsParms.BlockGroupPtr, opsParms.wsNewBlockGroupPassword, opsParms.wsCurrentBlockGroupPassword, wsAccessPassword, bufferPointer, continuous, synchronous);
                                                                                                    }
                                                                                                        else if ((type & OperationType.RS_CRITERIA) > 0)
                                                                                                        {
                                                                                                            // The native result is ignored, so rc stays 0, and
                                                                                                            // CriteriaEx passes synchronous 0, so no wait
                                                                                                            // follows.
                                                                                                            Native.RFID_CRITERIA_EX(bufferPointer);
                                                                                                        }

            // The wait runs only when the native call returned 0; any other code is returned
            // unchanged.
            if (rc == 0)
                rc = IfSynchronousThenWait(synchronous, ref szSyncData);
            // Cleared on every path past the prepare step, whether or not the call succeeded.
            IfSynchronousThenClose(synchronous);

            // Freed only after both the native call and any synchronous wait have returned.
            if (bufferPointer != IntPtr.Zero)
            {
                Marshal.FreeHGlobal(bufferPointer);
            }

            return rc;
        }
        
        public int CriteriaEx([In] SelectCriteria pCriteria, ref String szSyncData)
        {
            // The criteria are sent with continuous and synchronous both 0, and no opsParms fields
            // are used.
            return TagProtocolOps(OperationType.RS_CRITERIA, null, pCriteria, 0, 0, ref szSyncData);
        }

        public int InventoryEx([In] SelectCriteria pCriteria, [In] int continuous, [In] int synchronous, ref String szSyncData)
        {
            // Inventory needs no opsParms fields; only the criteria and the mode flags are passed.
            return TagProtocolOps(OperationType.RS_INVENTORY, null, pCriteria, continuous, synchronous, ref szSyncData);
        }

        public int ReadMemoryEx(int bank, int offset, int count, String wsAccessPassword,
            [In] SelectCriteria pCriteria, [In] int continuous, [In] int synchronous, ref String szSyncData)
        {
            // These fields must be set before TagProtocolOps runs, because it reads them from
            // opsParms and not from its own parameters.
            opsParms.bank = bank;
            opsParms.offset = offset;
            opsParms.count = count;
            return TagProtocolOps(OperationType.RS_READ, wsAccessPassword, pCriteria, continuous, synchronous, ref szSyncData);
        }

        public int WriteMemoryEx(int bank, int offset, String wsData, String wsAccessPassword,
            [In] SelectCriteria pCriteria, [In] int continuous, [In] int synchronous)
        {
            opsParms.bank = bank;
            opsParms.offset = offset;
            opsParms.wsData = wsData;
            // Operations that return no data pass opsParms.szSyncData as a scratch target for the
            // synchronous result.
            return TagProtocolOps(OperationType.RS_WRITE, wsAccessPassword, pCriteria, continuous, synchronous, ref opsParms.szSyncData);
        }

        public int LockMemoryEx(int kill, int access, int epc, int tid, int user, String wsAccessPassword,
            [In] SelectCriteria pCriteria, [In] int continuous, [In] int synchronous)
        {
            opsParms.kill = kill;
            opsParms.access = access;
            opsParms.epc = epc;
            opsParms.tid = tid;
            opsParms.user = user;
            return TagProtocolOps(OperationType.RS_LOCK, wsAccessPassword, pCriteria, continuous, synchronous, ref opsParms.szSyncData);
        }

        public int KillMemoryEx(String wsKillPassword, String wsAccessPassword,
            [In] SelectCriteria pCriteria, [In] int continuous, [In] int synchronous)
        {
            opsParms.wsKillPassword = wsKillPassword;
            return TagProtocolOps(OperationType.RS_KILL, wsAccessPassword, pCriteria, continuous, synchronous, ref opsParms.szSyncData);
        }

        public int ReEpcReadMemoryEx(int bank, int offset, int count, String wsAccessPassword,
            [In] SelectCriteria pCriteria, [In] int continuous, [In] int synchronous, ref String szSyncData, [In] int returnEpc)
        {
            opsParms.bank = bank;
            opsParms.offset = offset;
            opsParms.count = count;
            // Only returnEpc equal to 1 selects the variant that asks the native call to return
            // the EPC; any other value runs the plain read.
            if (returnEpc == 1)
                return TagProtocolOps(OperationType.RS_RT_READ, wsAccessPassword, pCriteria, continuous, synchronous, ref szSyncData);
            return TagProtocolOps(OperationType.RS_READ, wsAccessPassword, pCriteria, continuous, synchronous, ref szSyncData);
        }

        public int ReEpcWriteMemoryEx(int bank, int offset, String wsData, String wsAccessPassword,
            [In] SelectCriteria pCriteria, [In] int continuous, [In] int synchronous, [In] int returnEpc)
        {
            opsParms.bank = bank;
            opsParms.offset = offset;
            opsParms.wsData = wsData;
            // Same choice as ReEpcReadMemoryEx: 1 selects the EPC-returning write, and anything
            // else the plain write.
            if (returnEpc == 1)
                return TagProtocolOps(OperationType.RS_RT_WRITE, wsAccessPassword, pCriteria, continuous, synchronous, ref opsParms.szSyncData);
            return TagProtocolOps(OperationType.RS_WRITE, wsAccessPassword, pCriteria, continuous, synchronous, ref opsParms.szSyncData);
        }

        public int ReEpcLockMemoryEx(int kill, int access, int epc, int tid, int user, String wsAccessPassword,
            [In] SelectCriteria pCriteria, [In] int continuous, [In] int synchronous, [In] int returnEpc)
        {
            opsParms.kill = kill;
            opsParms.access = access;
            opsParms.epc = epc;
            opsParms.tid = tid;
            opsParms.user = user;
            // 1 selects the EPC-returning lock; any other value runs the plain lock.
            if (returnEpc == 1)
                return TagProtocolOps(OperationType.RS_RT_LOCK, wsAccessPassword, pCriteria, continuous, synchronous, ref opsParms.szSyncData);
            return TagProtocolOps(OperationType.RS_LOCK, wsAccessPassword, pCriteria, continuous, synchronous, ref opsParms.szSyncData);
        }

        public int ReEpcKillMemoryEx(String wsKillPassword, String wsAccessPassword,
            [In] SelectCriteria pCriteria, [In] int continuous, [In] int synchronous, [In] int returnEpc)
        {
            opsParms.wsKillPassword = wsKillPassword;
            // 1 selects the EPC-returning kill; any other value runs the plain kill.
            if (returnEpc == 1)
                return TagProtocolOps(OperationType.RS_RT_KILL, wsAccessPassword, pCriteria, continuous, synchronous, ref opsParms.szSyncData);
            return TagProtocolOps(OperationType.RS_KILL, wsAccessPassword, pCriteria, continuous, synchronous, ref opsParms.szSyncData);
        }



        public int BlockWriteMemoryEx(int bank, int offset, String wsData, String wsAccessPassword,
            [In] SelectCriteria pCriteria, [In] int continuous, [In] int synchronous)
        {
            opsParms.bank = bank;
            opsParms.offset = offset;
            opsParms.wsData = wsData;
            // The write result carries no data, so opsParms.szSyncData receives it, as in the
            // other data-less wrappers.
            return TagProtocolOps(OperationType.RS_BLOCK_WRITE, wsAccessPassword, pCriteria, continuous, synchronous, ref opsParms.szSyncData);
        }

        public int BlockEraseMemoryEx(int bank, int offset, int count, String wsAccessPassword,
            [In] SelectCriteria pCriteria, [In] int continuous, [In] int synchronous)
        {
            opsParms.bank = bank;
            opsParms.offset = offset;
            opsParms.count = count;
            return TagProtocolOps(OperationType.RS_BLOCK_ERASE, wsAccessPassword, pCriteria, continuous, synchronous, ref opsParms.szSyncData);
        }

        public int BlockPermaLockEx(int bank, int BlockPtr, int BlockRange, UInt32 Action, String wsAccessPassword,
            [In] SelectCriteria pCriteria, [In] int continuous, [In] int synchronous)
        {
            opsParms.bank = bank;
            opsParms.BlockPtr = BlockPtr;
            opsParms.BlockRange = BlockRange;
            opsParms.Action = Action;
            return TagProtocolOps(OperationType.RS_BLOCK_PERMALOCK, wsAccessPassword, pCriteria, continuous, synchronous, ref opsParms.szSyncData);
        }

        public int ReadBlockPermaLockEx(int bank, int BlockPtr, int BlockRange, String wsAccessPassword,
            [In] SelectCriteria pCriteria, [In] int continuous, [In] int synchronous, ref String szSyncData)
        {
            opsParms.bank = bank;
            opsParms.BlockPtr = BlockPtr;
            opsParms.BlockRange = BlockRange;
            // The caller's szSyncData receives the synchronous result text.
            return TagProtocolOps(OperationType.RS_READ_BLOCK_PERMALOCK, wsAccessPassword, pCriteria, continuous, synchronous, ref szSyncData);
        }

        public int AreaReadLock(int AreaGroupPtr, UInt32 MaskAction, String wsAreaGroupPassword, String wsAccessPassword,
            [In] SelectCriteria pCriteria, [In] int continuous, [In] int synchronous)
        {
            opsParms.AreaGroupPtr = AreaGroupPtr;
            opsParms.MaskAction = MaskAction;
            opsParms.wsAreaGroupPassword = wsAreaGroupPassword;
            return TagProtocolOps(OperationType.RS_AREA_READLOCK, wsAccessPassword, pCriteria, continuous, synchronous, ref opsParms.szSyncData);
        }

        public int AreaWriteLock(int AreaGroupPtr, UInt32 MaskAction, String wsAreaGroupPassword, String wsAccessPassword,
            [In] SelectCriteria pCriteria, [In] int continuous, [In] int synchronous)
        {
            opsParms.AreaGroupPtr = AreaGroupPtr;
            opsParms.MaskAction = MaskAction;
            opsParms.wsAreaGroupPassword = wsAreaGroupPassword;
            return TagProtocolOps(OperationType.RS_AREA_WRITELOCK, wsAccessPassword, pCriteria, continuous, synchronous, ref opsParms.szSyncData);
        }

        public int AreaWriteLockwoPwd(int AreaGroupPtr, UInt32 Action, String wsAccessPassword,
            [In] SelectCriteria pCriteria, [In] int continuous, [In] int synchronous)
        {
            opsParms.AreaGroupPtr = AreaGroupPtr;
            // Action is shared with BlockPermaLockEx, so each of the two calls overwrites the
            // value the other set.
            opsParms.Action = Action;
            return TagProtocolOps(OperationType.RS_AREA_WRITELOCK_WOPWD, wsAccessPassword, pCriteria, continuous, synchronous, ref opsParms.szSyncData);
        }

        public int ChgAreaGroupPwd(int AreaGroupPtr, String wsNewAreaGroupPassword, String wsCurrentAreaGroupPassword, String wsAccessPassword,
            [In] SelectCriteria pCriteria, [In] int continuous, [In] int synchronous)
        {
            opsParms.AreaGroupPtr = AreaGroupPtr;
            opsParms.wsNewAreaGroupPassword = wsNewAreaGroupPassword;
            opsParms.wsCurrentAreaGroupPassword = wsCurrentAreaGroupPassword;
            return TagProtocolOps(OperationType.RS_CHANGE_AREAGROUP_PWD, wsAccessPassword, pCriteria, continuous, synchronous, ref opsParms.szSyncData);
        }

        public int BurstWrite(int bank, int offset, String wsData, String wsAccessPassword,
            [In] SelectCriteria pCriteria, [In] int continuous, [In] int synchronous)
        {
            opsParms.bank = bank;
            opsParms.offset = offset;
            opsParms.wsData = wsData;
            return TagProtocolOps(OperationType.RS_BURST_WRITE, wsAccessPassword, pCriteria, continuous, synchronous, ref opsParms.szSyncData);
        }

        public int BurstErase(int bank, int offset, int count, String wsAccessPassword,
            [In] SelectCriteria pCriteria, [In] int continuous, [In] int synchronous)
        {
            opsParms.bank = bank;
            opsParms.offset = offset;
            opsParms.count = count;
            return TagProtocolOps(OperationType.RS_BURST_ERASE, wsAccessPassword, pCriteria, continuous, synchronous, ref opsParms.szSyncData);
        }

        public int ChgWordLock(int bank, int offset, UInt32 MaskAction, String wsBlockGroupPassword, String wsAccessPassword,
            [In] SelectCriteria pCriteria, [In] int continuous, [In] int synchronous)
        {
            opsParms.bank = bank;
            opsParms.offset = offset;
            opsParms.MaskAction = MaskAction;
            opsParms.wsBlockGroupPassword = wsBlockGroupPassword;
            return TagProtocolOps(OperationType.RS_CHANGE_WORDLOCK, wsAccessPassword, pCriteria, continuous, synchronous, ref opsParms.szSyncData);
        }

        public int ChgBlockLock(int BlockGroupPtr, UInt32 MaskAction, String wsBlockGroupPassword, String wsAccessPassword,
            [In] SelectCriteria pCriteria, [In] int continuous, [In] int synchronous)
        {
            opsParms.BlockGroupPtr = BlockGroupPtr;
            opsParms.MaskAction = MaskAction;
            opsParms.wsBlockGroupPassword = wsBlockGroupPassword;
            return TagProtocolOps(OperationType.RS_CHANGE_BLOCKLOCK, wsAccessPassword, pCriteria, continuous, synchronous, ref opsParms.szSyncData);
        }

        public int ReadBlockLock(int BlockGroupPtr, String wsAccessPassword,
            [In] SelectCriteria pCriteria, [In] int continuous, [In] int synchronous, ref String szSyncData)
        {
            opsParms.BlockGroupPtr = BlockGroupPtr;
            // The caller's szSyncData receives the synchronous result.
            return TagProtocolOps(OperationType.RS_READ_BLOCKLOCK, wsAccessPassword, pCriteria, continuous, synchronous, ref szSyncData);
        }

        public int ChgBlockGroupPwd(int BlockGroupPtr, String wsNewBlockGroupPassword, String wsCurrentBlockGroupPassword, String wsAccessPassword,
            [In] SelectCriteria pCriteria, [In] int continuous, [In] int synchronous)
        {
            opsParms.BlockGroupPtr = BlockGroupPtr;
            opsParms.wsNewBlockGroupPassword = wsNewBlockGroupPassword;
            opsParms.wsCurrentBlockGroupPassword = wsCurrentBlockGroupPassword;
            return TagProtocolOps(OperationType.RS_CHANGE_BLOCKGROUP_PWD, wsAccessPassword, pCriteria, continuous, synchronous, ref opsParms.szSyncData);
        }

        public int Inventory(String szMask)
        {
            // A null mask is sent as an empty string.
            return Native.RFID_INVENTORY_W((szMask == null) ? String.Empty : szMask);
        }

        public int StopOperation(int synchronous)
        {
            // synchronous is passed straight to the native stop, without touching the dispatcher
            // flag.
            return Native.RFID_STOP_OPERATION(synchronous);
        }

        public int InventoryNRead(MemoryType bank, int location, int length, String szMask)
        {
            // The MemoryType value is cast to its integer for the native call.
            return Native.RFID_INVENTORY_N_READ_W((int)bank, location, length, szMask);
        }

        public int ReadMemory(MemoryType bank, int location, int length, String szMask)
        {
            return Native.RFID_READ_W((int)bank, location, length, szMask);
        }

        public int ReadMemory(MemoryType bank, int location, int length)
        {
            // The overloads without a mask pass an empty string.
            return ReadMemory(bank, location, length, String.Empty);
        }

        public int WriteMemory(MemoryType bank, int location, String szData, String szMask)
        {
            return Native.RFID_WRITE_W((int)bank, location, szData, szMask);
        }

        public int WriteMemory(MemoryType bank, int location, String szData)
        {
            return WriteMemory(bank, location, szData, String.Empty);
        }

        public int LockMemory(int kill, int access, int epc, int tid, int user, String szMask)
        {
            return Native.RFID_LOCK_W(kill, access, epc, tid, user, szMask);
        }

        public int LockMemory(int kill, int access, int epc, int tid, int user)
        {
            return LockMemory(kill, access, epc, tid, user, String.Empty); 
        }

        public int KillMemory(String szKillPassword, String szMask)
        {
            return Native.RFID_KILL_W(szKillPassword, szMask);
        }

        public int KillMemory(String szKillPassword)
        {
            return KillMemory(szKillPassword, String.Empty);
        }

        public int CarrierWave()
        {
            return Native.RFID_CARRIERWAVE_W();
        }
    }
};
