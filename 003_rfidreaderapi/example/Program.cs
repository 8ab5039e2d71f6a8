using System;
using rfid.reader.api;

class Program
{
    static void Main(string[] args)
    {
        string text = args.Length > 0 ? args[0] : "HELLO";
        if (!Reader.LOAD_LIBRARY())
        {
            Console.WriteLine("driver not found");
            return;
        }
        Reader reader = new Reader();
        reader.Create();
        reader.Open("COM3", 115200);
        string epc = Reader.MakeEpcHexFromText(text);
        // PC and EPC start at word 1 of the EPC bank
        int rc = reader.WriteMemoryEx((int)MemoryType.EPC, 1, epc, null, null, 0, 1);
        Console.WriteLine("write " + epc + ": " + reader.Responses(rc.ToString()));
        string found = null;
        reader.InventoryEx(null, 0, 1, ref found);
        Console.WriteLine("inventory: " + found + " = \"" + Reader.MakeTextFromHex(found).TrimEnd() + "\"");
        reader.Close();
        reader.Destroy();
        Reader.FREE_LIBRARY();
    }
}
