using System;
using OBTATIA.MW;

class Program
{
    static void Main(string[] args)
    {
        string sku = args.Length > 0 ? args[0] : "CAB123XYZBKM1234567";
        if (!Codec.isSkuValid(sku))
        {
            Console.WriteLine("invalid code: " + sku);
            return;
        }
        string tag = Codec.getEncodeData(sku) + "00";
        Console.WriteLine("tag:    " + tag + (Codec.isHexValid(tag) ? " (valid)" : " (invalid)"));
        Console.WriteLine("decode: " + Codec.getDecodeData(tag));
        Console.WriteLine("style " + Codec.Style + ", color " + Codec.Color + ", size " + Codec.Size + ", serial " + Codec.Serial);
    }
}
