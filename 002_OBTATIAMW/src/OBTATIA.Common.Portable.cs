/*
 * Provides static helpers for hex text conversion, a check digit, log and work files under the
 * application base folder, and XML round-tripping of SqlParameter arrays. Both SaveLog overloads
 * write to one file per local calendar day in the folder held by TempFileFullName. SaveWork writes
 * to a caller-named file in the folder held by WorkFileFullName. Each of them creates its folder
 * on first use. ToSerializ and ToDeserialize form a pair: the string ToSerializ returns is the
 * input ToDeserialize parses. The only state is the two public path fields, which any caller may
 * reassign before writing.
 */
using System;
using System.Linq;
using System.Text;
using System.Collections;
using System.IO;
using System.Xml.Serialization;
using System.Xml;
using System.Data.SqlClient;


namespace OBTATIA.MW
{
    public static class CommonLib
    {
        /// <summary>
        /// 获取日志路径
        /// </summary>
        public static string TempFileFullName = AppDomain.CurrentDomain.BaseDirectory + "Log\\";

        /// <summary>
        /// 获取当前工作路径
        /// </summary>
        public static string WorkFileFullName = AppDomain.CurrentDomain.BaseDirectory + "Work\\";

        /// <summary>
        /// Reads the input two characters at a time as a hex number and appends the char with that
        /// code, so "4142" gives "AB". An odd length makes the last Substring throw, and a non-hex
        /// pair makes Convert throw FormatException.
        /// </summary>
        public static string getHexToString(string hexString)
        {
            StringBuilder sbil = new StringBuilder();
            for (int i = 0; i < hexString.Length; i = i + 2)
            {
                string strAscII = hexString.Substring(i, 2);
                sbil.Append(Convert.ToChar(Convert.ToUInt32(strAscII, 16)));
            }
            return sbil.ToString();
        }

        /// <summary>
        /// Gives two uppercase hex digits per byte of Encoding.Default's encoding of the text.
        /// BitConverter yields "41-42" for "AB", and removing the dashes leaves "4142". A character
        /// that takes several bytes in that encoding gives several pairs.
        /// </summary>
        public static string getStringToHex(string str)
        {
            byte[] byStr = System.Text.Encoding.Default.GetBytes(str);
            return System.BitConverter.ToString(byStr).Replace("-", "");
        }

        /// <summary>
        /// Returns the last length characters. A length above the string's length, or below zero,
        /// throws ArgumentOutOfRangeException.
        /// </summary>
        public static string RightB(this string value, int length)
        {
            return value.Substring(value.Length - length);
        }

        /// <summary>
        /// Walks the digits from the right, weighting the rightmost and every second one after it
        /// by 3 and the rest by 1. It returns the amount that lifts the sum to the next multiple of
        /// ten. For "12": 2×3 + 1 = 7, so the result is 3. An empty string gives 0, and a non-digit
        /// makes int.Parse throw.
        /// </summary>
        public static int checksum_ean13(string data)
        {
            int result = 0;
            for (int i = 0; i < data.Length; i++)
            {
                int num = int.Parse(data.Substring(data.Length - 1 - i, 1));
                result += (i % 2 == 0) ? num * 3 : num;
            }
            // A sum already divisible by ten yields 0 rather than 10, so the result is always a
            // single digit.
            if (result % 10 != 0)
            {
                return 10 - (result % 10);
            }
            return 0;
        }

        /// <summary>
        /// Appends each character's UTF-16 code in uppercase hex with no padding, so 'A' gives
        /// "41". A code below 16 gives a single digit, and one above 255 gives three or four. The
        /// result splits back correctly through getHexToString only when every code lies between 16
        /// and 255.
        /// </summary>
        public static string getStrToHex(string data)
        {
            string hax = "";
            char[] ch = data.ToCharArray();
            foreach (var item in ch)
            {
                int charValue = Convert.ToInt32(item);
                string s = string.Format("{0:X}", charValue);
                hax += s;
            }
            return hax;
        }
        /// <summary>
        /// 保存日志操作
        /// </summary>
        /// <param name="LogArray"></param>
        public static void SaveLog(ArrayList LogArray)
        {
            // Each element is written, followed by CRLF, to a file named after the local date as
            // yyyyMMdd.log. Elements must be strings, because the foreach casts each one and any
            // other type throws InvalidCastException.
            if (!Directory.Exists(TempFileFullName))
            {
                Directory.CreateDirectory(TempFileFullName);
            }

            string FileName = DateTime.Now.ToString("yyyyMMdd") + ".log";


            // An existing file is opened for appending; otherwise OpenOrCreate starts a new file
            // at position zero. FileShare.ReadWrite lets other readers and writers keep the file
            // open meanwhile.
            if (File.Exists(TempFileFullName + FileName))
            {
                //写入
                using (StreamWriter StrmWriter = new StreamWriter(new FileStream(TempFileFullName + FileName, FileMode.Append, FileAccess.Write, FileShare.ReadWrite)))
                {
                    foreach (string item in LogArray)
                    {
                        // Passing the text through Encoding.Default turns characters that encoding
                        // cannot represent into its replacement character. The StreamWriter then
                        // writes the resulting text as UTF-8.
                        StrmWriter.Write(Encoding.Default.GetChars(Encoding.Default.GetBytes(item)));
                        StrmWriter.Write(Encoding.Default.GetChars(Encoding.Default.GetBytes("\r\n")));
                    }
                    StrmWriter.Flush();
                    StrmWriter.Close();
                }
            }
            else
            {
                using (StreamWriter StrmWriter = new StreamWriter(new FileStream(TempFileFullName + FileName,FileMode.OpenOrCreate,FileAccess.ReadWrite,FileShare.ReadWrite)))
                {
                    foreach (string item in LogArray)
                    {
                        StrmWriter.Write(Encoding.Default.GetChars(Encoding.Default.GetBytes(item)));
                        StrmWriter.Write(Encoding.Default.GetChars(Encoding.Default.GetBytes("\r\n")));
                    }

                    StrmWriter.Flush();
                    StrmWriter.Close();
                }
            }
        }

        /// <summary>
        /// 保存日志操作
        /// </summary>
        /// <param name="LogStr"></param>
        public static void SaveLog(string LogStr)
        {
            // Uses the same file choice and encoding round trip as the list overload, for a single
            // entry and its CRLF.
            if (!Directory.Exists(TempFileFullName))
            {
                Directory.CreateDirectory(TempFileFullName);
            }

            string FileName = DateTime.Now.ToString("yyyyMMdd") + ".log";


            if (File.Exists(TempFileFullName + FileName))
            {
                //写入
                using (StreamWriter StrmWriter = new StreamWriter(new FileStream(TempFileFullName + FileName, FileMode.Append, FileAccess.Write, FileShare.ReadWrite)))
                {
                    StrmWriter.Write(Encoding.Default.GetChars(Encoding.Default.GetBytes(LogStr)));
                    StrmWriter.Write(Encoding.Default.GetChars(Encoding.Default.GetBytes("\r\n")));

                    StrmWriter.Flush();
                    StrmWriter.Close();
                }
            }
            else
            {
                using (StreamWriter StrmWriter = new StreamWriter(new FileStream(TempFileFullName + FileName, FileMode.OpenOrCreate, FileAccess.ReadWrite, FileShare.ReadWrite)))
                {
                    StrmWriter.Write(Encoding.Default.GetChars(Encoding.Default.GetBytes(LogStr)));
                    StrmWriter.Write(Encoding.Default.GetChars(Encoding.Default.GetBytes("\r\n")));

                    StrmWriter.Flush();
                    StrmWriter.Close();
                }
            }
        }

        /// <summary>
        /// Joins the items with CRLF and writes them to fileName inside the Work folder, with no
        /// trailing line break. A later call on the same file therefore continues on the line where
        /// this one ended. Items become text through ToString, and a null item becomes an empty
        /// line.
        /// </summary>
        public static void SaveWork(ArrayList WorkArray, string fileName)
        {
            if (!Directory.Exists(WorkFileFullName))
            {
                Directory.CreateDirectory(WorkFileFullName);
            }

            string strContent = string.Join("\r\n", WorkArray.ToArray());


            if (File.Exists(WorkFileFullName + fileName))
            {
                //写入
                using (StreamWriter StrmWriter = new StreamWriter(new FileStream(WorkFileFullName + fileName, FileMode.Append, FileAccess.Write, FileShare.ReadWrite)))
                {
                    StrmWriter.Write(Encoding.Default.GetChars(Encoding.Default.GetBytes(strContent)));
                    StrmWriter.Flush();
                    StrmWriter.Close();
                }
            }
            else
            {
                using (StreamWriter StrmWriter = new StreamWriter(new FileStream(WorkFileFullName + fileName, FileMode.OpenOrCreate, FileAccess.ReadWrite, FileShare.ReadWrite)))
                {
                    StrmWriter.Write(Encoding.Default.GetChars(Encoding.Default.GetBytes(strContent)));
                    StrmWriter.Flush();
                    StrmWriter.Close();
                }
            }
        }

        /// <summary>
        /// 将SQLParameter转换成XML文件
        /// </summary>
        /// <param name="oracleParam">SQLParameter集合</param>
        /// <returns></returns>
        public static string ToSerializ(SqlParameter[] oracleParam)
        {
            // Serializes the array as indented UTF-8 XML into memory, then reads the same stream
            // back as a string.
            using (MemoryStream ms = new MemoryStream())
            {
                using (XmlTextWriter writer = new XmlTextWriter(ms, Encoding.UTF8))
                {
                    writer.Formatting = Formatting.Indented;
                    // SqlValue repeats Value as a System.Data.SqlTypes object, which XmlSerializer
                    // cannot write through an object-typed property, so only Value is written.
                    XmlAttributeOverrides overrides = new XmlAttributeOverrides();
                    overrides.Add(typeof(SqlParameter), "SqlValue", new XmlAttributes { XmlIgnore = true });
                    XmlSerializer xs = new XmlSerializer(typeof(SqlParameter[]), overrides);
                    xs.Serialize(writer, oracleParam);
                    // Rewinding is needed because the writer leaves the stream at its end; without
                    // it the reader would return an empty string.
                    ms.Position = 0;
                    using (StreamReader sr = new StreamReader(ms)) 
                    {
                        return sr.ReadToEnd();
                    }
                }
            }
        }
        /// <summary>
        /// 将XML文件转成SQLParameter
        /// </summary>
        /// <param name="param">XML字符串</param>
        /// <returns></returns>
        public static SqlParameter[] ToDeserialize(string param)
        {
            // This serializer is built without the SqlValue override that ToSerializ uses.
            XmlSerializer xes = new XmlSerializer(typeof(SqlParameter[]));
            using (StringReader sr = new StringReader(param))
            {
                using (XmlTextReader xr = new XmlTextReader(sr))
                {
                    // With no resolver, the reader does not fetch external DTDs or entities
                    // referenced in the input.
                    xr.XmlResolver = null;
                    // Malformed XML, or a root that is not a SqlParameter array, makes Deserialize
                    // throw InvalidOperationException.
                    SqlParameter[] oracleParam = (SqlParameter[])xes.Deserialize(xr);
                    return oracleParam;
                }
            }
        }
    }
}
