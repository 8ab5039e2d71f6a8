using System;
using System.Runtime.InteropServices;

namespace rfid.reader.api
{
    /// <summary>
    /// The reader driver's exports. The _W functions and the ws… parameters take UTF-16 strings;
    /// RFID_OPEN takes its address as ANSI. Criteria are the block MarshalSelectCriteria lays out.
    /// </summary>
    static class Native
    {
        const string DLL = "rfid.reader.api.dll";

        [DllImport(DLL)] public static extern void RFID_CREATE();
        [DllImport(DLL)] public static extern void RFID_DESTROY();
        [DllImport(DLL, CharSet = CharSet.Ansi)] public static extern int RFID_OPEN(String szAddr, int nPortOrBaud);
        [DllImport(DLL)] public static extern int RFID_CLOSE();
        [DllImport(DLL)] public static extern int RFID_IS_OPEN();
        [DllImport(DLL)] public static extern int RFID_IS_BUSY();
        [DllImport(DLL)] public static extern int RFID_IS_MULTIPORT();
        [DllImport(DLL)] public static extern void RFID_SET_MODELTYPE(int nModelType);
        [DllImport(DLL)] public static extern void RFID_SET_TAGTYPE(int nTagType);
        [DllImport(DLL)] public static extern int RFID_STOP_OPERATION(int synchronous);
        [DllImport(DLL)] public static extern IntPtr RFID_GET_EVENT(int again);
        [DllImport(DLL)] public static extern int RFID_GET_EVENT_COUNT();
        [DllImport(DLL, CharSet = CharSet.Unicode)] public static extern IntPtr RFID_RESPONSES_W(String wsCode);
        [DllImport(DLL, CharSet = CharSet.Unicode)] public static extern IntPtr RFID_GET_SETTING_W(String wsType);
        [DllImport(DLL, CharSet = CharSet.Unicode)] public static extern void RFID_SET_SETTING_W(String wsType, String wsData);
        [DllImport(DLL)] public static extern int RFID_SET_DEFAULT_SETTINGS();
        [DllImport(DLL, CharSet = CharSet.Unicode)] public static extern int RFID_SAVE_SETTINGS_W(String wsName);
        [DllImport(DLL, CharSet = CharSet.Unicode)] public static extern int RFID_RESTORE_SETTINGS_W(String wsName);
        [DllImport(DLL)] public static extern int RFID_CRITERIA_EX(IntPtr pCriteria);
        [DllImport(DLL)] public static extern int RFID_INVENTORY_EX(IntPtr pCriteria, int continuous, int synchronous, IntPtr reserved);
        [DllImport(DLL, CharSet = CharSet.Unicode)] public static extern int RFID_INVENTORY_W(String wsMask);
        [DllImport(DLL, CharSet = CharSet.Unicode)] public static extern int RFID_INVENTORY_N_READ_W(int bank, int location, int length, String wsMask);
        [DllImport(DLL, CharSet = CharSet.Unicode)] public static extern int RFID_READ_W(int bank, int location, int length, String wsMask);
        [DllImport(DLL, CharSet = CharSet.Unicode)] public static extern int RFID_WRITE_W(int bank, int location, String wsData, String wsMask);
        [DllImport(DLL, CharSet = CharSet.Unicode)] public static extern int RFID_LOCK_W(int kill, int access, int epc, int tid, int user, String wsMask);
        [DllImport(DLL, CharSet = CharSet.Unicode)] public static extern int RFID_KILL_W(String wsKillPassword, String wsMask);
        [DllImport(DLL)] public static extern int RFID_CARRIERWAVE_W();

        [DllImport(DLL, CharSet = CharSet.Unicode)] public static extern int RFID_READ_EX(int bank, int offset, int count, String wsAccessPassword, IntPtr pCriteria, int continuous, int synchronous, IntPtr reserved);
        [DllImport(DLL, CharSet = CharSet.Unicode)] public static extern int RFID_WRITE_EX(int bank, int offset, String wsData, String wsAccessPassword, IntPtr pCriteria, int continuous, int synchronous);
        [DllImport(DLL, CharSet = CharSet.Unicode)] public static extern int RFID_LOCK_EX(int kill, int access, int epc, int tid, int user, String wsAccessPassword, IntPtr pCriteria, int continuous, int synchronous);
        [DllImport(DLL, CharSet = CharSet.Unicode)] public static extern int RFID_KILL_EX(String wsKillPassword, String wsAccessPassword, IntPtr pCriteria, int continuous, int synchronous);
        [DllImport(DLL, CharSet = CharSet.Unicode)] public static extern int RFID_REEPC_READ_EX(int bank, int offset, int count, String wsAccessPassword, IntPtr pCriteria, int continuous, int synchronous, IntPtr reserved, int returnEpc);
        [DllImport(DLL, CharSet = CharSet.Unicode)] public static extern int RFID_REEPC_WRITE_EX(int bank, int offset, String wsData, String wsAccessPassword, IntPtr pCriteria, int continuous, int synchronous, int returnEpc);
        [DllImport(DLL, CharSet = CharSet.Unicode)] public static extern int RFID_REEPC_LOCK_EX(int kill, int access, int epc, int tid, int user, String wsAccessPassword, IntPtr pCriteria, int continuous, int synchronous, int returnEpc);
        [DllImport(DLL, CharSet = CharSet.Unicode)] public static extern int RFID_REEPC_KILL_EX(String wsKillPassword, String wsAccessPassword, IntPtr pCriteria, int continuous, int synchronous, int returnEpc);
        [DllImport(DLL, CharSet = CharSet.Unicode)] public static extern int RFID_BLOCK_WRITE_EX(int bank, int offset, String wsData, String wsAccessPassword, IntPtr pCriteria, int continuous, int synchronous);
        [DllImport(DLL, CharSet = CharSet.Unicode)] public static extern int RFID_BLOCK_ERASE_EX(int bank, int offset, int count, String wsAccessPassword, IntPtr pCriteria, int continuous, int synchronous);
        [DllImport(DLL, CharSet = CharSet.Unicode)] public static extern int RFID_BLOCK_PERMALOCK_EX(int bank, int BlockPtr, int BlockRange, UInt32 Action, String wsAccessPassword, IntPtr pCriteria, int continuous, int synchronous);
        [DllImport(DLL, CharSet = CharSet.Unicode)] public static extern int RFID_READ_BLOCK_PERMALOCK_EX(int bank, int BlockPtr, int BlockRange, String wsAccessPassword, IntPtr pCriteria, int continuous, int synchronous, IntPtr reserved);
        [DllImport(DLL, CharSet = CharSet.Unicode)] public static extern int RFID_AREA_READLOCK_EX(int AreaGroupPtr, UInt32 MaskAction, String wsAreaGroupPassword, String wsAccessPassword, IntPtr pCriteria, int continuous, int synchronous);
        [DllImport(DLL, CharSet = CharSet.Unicode)] public static extern int RFID_AREA_WRITELOCK_EX(int AreaGroupPtr, UInt32 MaskAction, String wsAreaGroupPassword, String wsAccessPassword, IntPtr pCriteria, int continuous, int synchronous);
        [DllImport(DLL, CharSet = CharSet.Unicode)] public static extern int RFID_AREA_WRITELOCK_WOPWD_EX(int AreaGroupPtr, UInt32 Action, String wsAccessPassword, IntPtr pCriteria, int continuous, int synchronous);
        [DllImport(DLL, CharSet = CharSet.Unicode)] public static extern int RFID_CHANGE_AREAGROUP_PWD_EX(int AreaGroupPtr, String wsNewAreaGroupPassword, String wsCurrentAreaGroupPassword, String wsAccessPassword, IntPtr pCriteria, int continuous, int synchronous);
        [DllImport(DLL, CharSet = CharSet.Unicode)] public static extern int RFID_BURST_WRITE_EX(int bank, int offset, String wsData, String wsAccessPassword, IntPtr pCriteria, int continuous, int synchronous);
        [DllImport(DLL, CharSet = CharSet.Unicode)] public static extern int RFID_BURST_ERASE_EX(int bank, int offset, int count, String wsAccessPassword, IntPtr pCriteria, int continuous, int synchronous);
        [DllImport(DLL, CharSet = CharSet.Unicode)] public static extern int RFID_CHANGE_WORDLOCK_EX(int bank, int offset, UInt32 MaskAction, String wsBlockGroupPassword, String wsAccessPassword, IntPtr pCriteria, int continuous, int synchronous);
        [DllImport(DLL, CharSet = CharSet.Unicode)] public static extern int RFID_CHANGE_BLOCKLOCK_EX(int BlockGroupPtr, UInt32 MaskAction, String wsBlockGroupPassword, String wsAccessPassword, IntPtr pCriteria, int continuous, int synchronous);
        [DllImport(DLL, CharSet = CharSet.Unicode)] public static extern int RFID_READ_BLOCKLOCK_EX(int BlockGroupPtr, String wsAccessPassword, IntPtr pCriteria, int continuous, int synchronous, IntPtr reserved);
        [DllImport(DLL, CharSet = CharSet.Unicode)] public static extern int RFID_CHANGE_BLOCKGROUP_PWD_EX(int BlockGroupPtr, String wsNewBlockGroupPassword, String wsCurrentBlockGroupPassword, String wsAccessPassword, IntPtr pCriteria, int continuous, int synchronous);
    }
}
