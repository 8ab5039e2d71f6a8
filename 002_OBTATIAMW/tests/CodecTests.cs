using OBTATIA.MW;
using Xunit;

namespace OBTATIA.MW.Tests
{
    public class CodecTests
    {
        [Theory]
        [InlineData("CAB123XYZBKM1234567", "CAB123XYZ", "BK", "M", "1234567")]
        [InlineData("PQM908NRA01FREE7654321", "PQM908NRA", "01", "FREE", "7654321")]
        public void EncodedCodeDecodesToItsParts(string sku, string style, string color, string size, string serial)
        {
            string hex = Codec.getEncodeData(sku);

            Assert.Equal(30, hex.Length);
            Assert.True(Codec.isHexValid(hex + "00"));
            Assert.Equal(sku, Codec.getDecodeData(hex + "00"));
            Assert.Equal(style, Codec.Style);
            Assert.Equal(color, Codec.Color);
            Assert.Equal(size, Codec.Size);
            Assert.Equal(serial, Codec.Serial);
        }

        [Theory]
        [InlineData("CAB123XYZBKM1234567", true)]
        [InlineData("CAB123XYZ1234567", false)]
        [InlineData("CAB123XYZBK1234567", false)]
        [InlineData("CAB123XYZBKXL1234567", false)]
        [InlineData("CAB123XYZBKFREE12345678", false)]
        [InlineData("CAB123XYZbKM1234567", false)]
        [InlineData("AAB123XYZBKM1234567", false)]
        [InlineData("CAB123XYZBKM12345X7", false)]
        public void SkuRules(string sku, bool valid)
        {
            Assert.Equal(valid, Codec.isSkuValid(sku));
        }

        [Fact]
        public void SizeOutsideTheTableIsNotEncoded()
        {
            Assert.Throws<System.ArgumentException>(() => Codec.getEncodeData("CAB123XYZBKXL1234567"));
        }

        [Theory]
        [InlineData("C01234ABC1234567890155555555500", false)]
        [InlineData("301234ABC12345678901AAAAA5555500", false)]
        [InlineData("C01234ABC123456789X1AAAAA5555500", false)]
        [InlineData("C01234ABC12345678901AAAAA5555400", false)]
        public void HexRules(string hex, bool valid)
        {
            Assert.Equal(valid, Codec.isHexValid(hex));
        }
    }
}
