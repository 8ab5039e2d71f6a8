/*
 * Converts a code made of a 9-character style, a 2-character color, a size from sizeTable and a
 * 7-character serial to and from a hex string, and checks both forms. getEncodeData swaps the size
 * for its 2-digit table index. It writes each character as its position in one of three tables
 * (digits, A to M, N to Z) as one hex digit. It then appends a 10-digit hex field that packs two
 * bits per character naming the table used. getDecodeData reverses this and stores the pieces in
 * the static Style, Color, Size and Serial properties, which every decode overwrites.
 */
using System;
using System.Collections.Generic;
using System.Linq;

namespace OBTATIA.MW
{
    public static class Codec
    {
        /// <summary>
        /// A character's position in its table becomes one hex digit, so a table can hold at most
        /// 16 entries; these hold 10, 13 and 13.
        /// </summary>
        static List<string> idxTable1 = new List<string>();
        static List<string> idxTable2 = new List<string>();
        static List<string> idxTable3 = new List<string>();
        /// <summary>
        /// The 25 entries are addressed in the encoded data by a 2-digit decimal index, 00 to 24.
        /// </summary>
        static List<string> sizeTable = new List<string>();
        /// <summary>
        /// These fields hold the parts of the last code decoded. They stay empty until
        /// getDecodeData runs and are shared by all callers.
        /// </summary>
        static string _style = "";
        public static string Style
        {
            get { return _style; }
        }

        static string _color = "";
        public static string Color
        {
            get { return _color; }
        }

        static string _size = "";
        public static string Size
        {
            get { return _size; }
        }

        static string _serial = "";
        public static string Serial
        {
            get { return _serial; }
        }

        /// <summary>
        /// Runs once before Codec is first used. The order of the Add calls fixes every index, so
        /// reordering or inserting entries changes the meaning of hex already produced.
        /// </summary>
        static Codec()
        {
            idxTable1.Add("0");
            idxTable1.Add("1");
            idxTable1.Add("2");
            idxTable1.Add("3");
            idxTable1.Add("4");
            idxTable1.Add("5");
            idxTable1.Add("6");
            idxTable1.Add("7");
            idxTable1.Add("8");
            idxTable1.Add("9");
            idxTable2.Add("A");
            idxTable2.Add("B");
            idxTable2.Add("C");
            idxTable2.Add("D");
            idxTable2.Add("E");
            idxTable2.Add("F");
            idxTable2.Add("G");
            idxTable2.Add("H");
            idxTable2.Add("I");
            idxTable2.Add("J");
            idxTable2.Add("K");
            idxTable2.Add("L");
            idxTable2.Add("M");
            idxTable3.Add("N");
            idxTable3.Add("O");
            idxTable3.Add("P");
            idxTable3.Add("Q");
            idxTable3.Add("R");
            idxTable3.Add("S");
            idxTable3.Add("T");
            idxTable3.Add("U");
            idxTable3.Add("V");
            idxTable3.Add("W");
            idxTable3.Add("X");
            idxTable3.Add("Y");
            idxTable3.Add("Z");
            sizeTable.Add("S");
            sizeTable.Add("M");
            sizeTable.Add("L");
            sizeTable.Add("FREE");
            sizeTable.Add("50");
            sizeTable.Add("52");
            sizeTable.Add("54");
            sizeTable.Add("56");
            sizeTable.Add("58");
            sizeTable.Add("85");
            sizeTable.Add("90");
            sizeTable.Add("95");
            sizeTable.Add("100");
            sizeTable.Add("105");
            sizeTable.Add("110");
            sizeTable.Add("120");
            sizeTable.Add("130");
            sizeTable.Add("140");
            sizeTable.Add("150");
            sizeTable.Add("160");
            sizeTable.Add("170");
            sizeTable.Add("180");
            sizeTable.Add("190");
            sizeTable.Add("200");
            sizeTable.Add("210");
        }

        /// <summary>
        /// The size is the text between the first 11 characters and the last 7. After it is
        /// replaced by its 2-digit index the code is 20 characters long. The result is 20 data hex
        /// digits followed by 10 hex digits of code set. A size that is not in the size table throws
        /// ArgumentException.
        /// </summary>
        public static string getEncodeData(string sku)
        {
            string codeSet = "";
            string sizeNumber = "";
            // For a code of 11 characters, "M" and 7 characters, the middle text "M" has index 1
            // and becomes "01" below. A length of 17 or less makes Substring throw before the
            // lookup, and a length of 18 gives an empty size, which is not found.
            int sizeIndex = sizeTable.IndexOf(sku.Substring(0, sku.Length - 7).Substring(11));
            if (sizeIndex < 0)
            {
                throw new ArgumentException("The size is not in the size table.", "sku");
            }
            sizeNumber = sizeIndex.ToString().PadLeft(2, '0');
            sku = sku.Substring(0, 11) + sizeNumber + sku.Substring(sku.Length - 7);
            // Ordinal comparison puts digits, and any other character below 'A', in set 1; 'A' to
            // 'M' in set 2; and everything from 'N' upward in set 3.
            for (int i = 0; i < sku.Length; i++)
            {
                if (string.CompareOrdinal(sku.Substring(i, 1), "A") < 0)
                {
                    codeSet += "1";
                    continue;
                }
                else if (string.CompareOrdinal(sku.Substring(i, 1), "N") < 0)
                {
                    codeSet += "2";
                    continue;
                }
                codeSet += "3";
            }
            string hexStr = "";
            int idx = 0;
            // For a valid character the index is 0 to 12, a single hex digit. A character missing
            // from its set's table, such as punctuation or a lowercase letter, gets index -1,
            // which formats as "FFFFFFFF".
            for (int i = 0; i < sku.Length; i++)
            {
                if (codeSet.Substring(i, 1) == "1")
                {
                    idx = idxTable1.IndexOf(sku.Substring(i, 1));
                    hexStr += idx.ToString("X");
                }
                else if (codeSet.Substring(i, 1) == "2")
                {
                    idx = idxTable2.IndexOf(sku.Substring(i, 1));
                    hexStr += idx.ToString("X");
                }
                else
                {
                    idx = idxTable3.IndexOf(sku.Substring(i, 1));
                    hexStr += idx.ToString("X");
                }
            }
            string bin = "";
            for (int i = 0; i < codeSet.Length; i++)
            {
                // Each set number becomes two bits: 1 as 01, 2 as 10, 3 as 11. The code is always
                // 20 characters here, giving exactly 40 bits, so the padding never adds anything.
                // No set is 0, so the leading bits are never 00 and the value prints as a full 10
                // hex digits; for example, sets 2 then 3 start it with binary 1011, hex B.
                bin += Convert.ToString(Convert.ToInt16(codeSet.Substring(i, 1)), 2).PadLeft(2, '0');
            }
            bin = bin.PadRight(40, '0');
            return hexStr + Convert.ToInt64(bin, 2).ToString("X");
        }

        /// <summary>
        /// Drops the last two hex digits, then treats the final 10 of the rest as the packed sets
        /// and everything before them as data. A 32-digit input leaves 20 data digits, one per
        /// character, and 20 two-bit sets.
        /// </summary>
        public static string getDecodeData(string hex)
        {
            hex = hex.Substring(0, hex.Length - 2);
            string codeSetHex = hex.Substring(hex.Length - 10);
            short hexNumber;
            string codeSet = "";
            for (int i = 0; i < codeSetHex.Length; i += 2)
            {
                // Each byte unpacks into four sets from its high bits down, so "B6" (10110110)
                // gives 2, 3, 1, 2, the order in which getEncodeData packed them.
                hexNumber = Convert.ToInt16(codeSetHex.Substring(i, 2), 16);
                codeSet += Convert.ToString(((hexNumber & 192) >> 6));
                codeSet += Convert.ToString(((hexNumber & 48) >> 4));
                codeSet += Convert.ToString(((hexNumber & 12) >> 2));
                codeSet += Convert.ToString((hexNumber & 3));
            }
            int sec, fir;
            string result = "";
            // Data digits are read two at a time, high nibble then low, and data digit i uses set
            // i. A set of 0 falls to the N to Z table, and a nibble beyond a table's end throws
            // ArgumentOutOfRangeException.
            for (int i = 0; i < hex.Length - 10; i += 2)
            {
                hexNumber = Convert.ToInt16(hex.Substring(i, 2), 16);
                sec = (hexNumber >> 4) & 0x0F;
                fir = hexNumber & 0x0F;
                if (codeSet.Substring(i, 1) == "1")
                {
                    result += idxTable1[sec];
                }
                else if (codeSet.Substring(i, 1) == "2")
                {
                    result += idxTable2[sec];
                }
                else
                {
                    result += idxTable3[sec];
                }
                if (codeSet.Substring(i + 1, 1) == "1")
                {
                    result += idxTable1[fir];
                }
                else if (codeSet.Substring(i + 1, 1) == "2")
                {
                    result += idxTable2[fir];
                }
                else
                {
                    result += idxTable3[fir];
                }
            }
            // Characters 11 and 12 hold the size index written by getEncodeData, so "01" restores
            // "M". The returned text puts the size text back between the color and the serial.
            _style = result.Substring(0, 9);
            _color = result.Substring(9, 2);
            _size = sizeTable[Convert.ToInt16(result.Substring(11, 2))];
            _serial = result.Substring(result.Length - 7);
            return _style + _color + _size + _serial;
        }

        /// <summary>
        /// Reads the size from the same position getEncodeData does, so a code that passes yields a
        /// size index that is found there.
        /// </summary>
        public static bool isSkuValid(string sku)
        {
            // The size is 1 to 4 characters, so a valid code is 19 to 22 characters long, with 11
            // characters before the size and 7 after it. The size must be in the size table.
            if (sku.Length < 19 || sku.Length > 22)
            {
                return false;
            }
            if (!sizeTable.Contains(sku.Substring(11, sku.Length - 18)))
            {
                return false;
            }
            if (sku.Any(char.IsLower))
            {
                return false;
            }
            if (sku.Substring(0, 1) != "C" && sku.Substring(0, 1) != "R" &&
                sku.Substring(0, 1) != "M" && sku.Substring(0, 1) != "P")
            {
                return false;
            }
            int a;
            // int.TryParse with its default style accepts a leading sign and surrounding
            // whitespace, so these five characters need not all be digits to pass.
            if (!int.TryParse(sku.Substring(sku.Length - 5), out a))
            {
                return false;
            }
            return true;
        }

        /// <summary>
        /// The minimum of 32 digits matches getDecodeData, which drops two digits and needs 10 set
        /// digits after the data.
        /// </summary>
        public static bool isHexValid(string hex)
        {
            if (hex.Length < 32)
            {
                return false;
            }
            // This digit is the table position of the code's first character as getEncodeData
            // writes it: a leading C or P gives 2, R gives 4 and M gives C, the letters isSkuValid
            // allows.
            if (hex.Substring(0, 1) != "2" && hex.Substring(0, 1) != "4" &&
                hex.Substring(0, 1) != "C")
            {
                return false;
            }
            int a;
            // For a 32-digit input, these six digits are the last six data digits.
            if (!int.TryParse(hex.Substring(hex.Length - 18, 6), out a))
            {
                return false;
            }
            if (hex.Substring(hex.Length - 5) != "55500")
            {
                return false;
            }
            return true;
        }
    }
}
