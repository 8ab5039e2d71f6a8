using System;
using System.Collections;
using System.Data;
using System.Data.SqlClient;
using System.IO;
using OBTATIA.MW;
using Xunit;

namespace OBTATIA.MW.Tests
{
    public class CommonLibTests
    {
        // The runner's AppDomain base lacks a trailing separator, so the folders go beside the tests.
        static readonly string Here = Path.GetDirectoryName(typeof(CommonLibTests).Assembly.Location);

        [Fact]
        public void HexHelpers()
        {
            Assert.Equal("AB", CommonLib.getHexToString("4142"));
            Assert.Equal("4142", CommonLib.getStringToHex("AB"));
            Assert.Equal("41A", CommonLib.getStrToHex("A\n"));
            Assert.Equal("345", "12345".RightB(3));
            Assert.Equal(1, CommonLib.checksum_ean13("400638133393"));
            Assert.Equal(0, CommonLib.checksum_ean13("000000000000"));
        }

        [Fact]
        public void SaveLogAppendsToTheDaysFile()
        {
            CommonLib.TempFileFullName = Path.Combine(Here, "Log") + "\\";
            if (Directory.Exists(CommonLib.TempFileFullName))
                Directory.Delete(CommonLib.TempFileFullName, true);
            string file = CommonLib.TempFileFullName + DateTime.Now.ToString("yyyyMMdd") + ".log";

            CommonLib.SaveLog("first");
            CommonLib.SaveLog(new ArrayList { "second", "third" });

            Assert.Equal("first\r\nsecond\r\nthird\r\n", File.ReadAllText(file));
        }

        [Fact]
        public void SaveWorkWritesThenAppends()
        {
            CommonLib.WorkFileFullName = Path.Combine(Here, "Work") + "\\";
            if (Directory.Exists(CommonLib.WorkFileFullName))
                Directory.Delete(CommonLib.WorkFileFullName, true);

            CommonLib.SaveWork(new ArrayList { "a", "b" }, "work.txt");
            CommonLib.SaveWork(new ArrayList { "c" }, "work.txt");

            Assert.Equal("a\r\nbc", File.ReadAllText(CommonLib.WorkFileFullName + "work.txt"));
        }

        [Fact]
        public void SqlParametersRoundTripThroughXml()
        {
            SqlParameter[] parameters =
            {
                new SqlParameter("@id", SqlDbType.Int) { Value = 42 },
                new SqlParameter("@name", SqlDbType.NVarChar) { Value = "kim" },
            };

            SqlParameter[] back = CommonLib.ToDeserialize(CommonLib.ToSerializ(parameters));

            Assert.Equal(2, back.Length);
            Assert.Equal("@id", back[0].ParameterName);
            Assert.Equal(SqlDbType.Int, back[0].SqlDbType);
            Assert.Equal(42, back[0].Value);
            Assert.Equal("@name", back[1].ParameterName);
            Assert.Equal(SqlDbType.NVarChar, back[1].SqlDbType);
            Assert.Equal("kim", back[1].Value);
        }
    }
}
