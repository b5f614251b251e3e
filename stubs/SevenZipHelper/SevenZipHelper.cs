// Stand-in for the SevenZipHelper assembly (outside code, not to be had here): Compress/Decompress of a byte array
// with LZMA, the work done by SharpCompress's LzmaStream. Layout of a compressed array, as in the .lzma format:
// 5 bytes of coder properties, the uncompressed length as 8 bytes little-endian, then the LZMA stream.
using System;
using System.IO;
using SharpCompress.Compressors.LZMA;

namespace SevenZipHelper
{
    public static class SevenZipHelper
    {
        public static byte[] Compress(byte[] inputBytes)
        {
            using (MemoryStream packed = new MemoryStream())
            {
                using (LzmaStream lzma = new LzmaStream(new LzmaEncoderProperties(), false, packed))
                {
                    lzma.Write(inputBytes, 0, inputBytes.Length);
                    lzma.Close();
                    byte[] header = new byte[13];
                    Array.Copy(lzma.Properties, header, 5);
                    Array.Copy(BitConverter.GetBytes((long)inputBytes.Length), 0, header, 5, 8);
                    byte[] result = new byte[13 + packed.Length];
                    header.CopyTo(result, 0);
                    Array.Copy(packed.ToArray(), 0, result, 13, packed.Length);
                    return result;
                }
            }
        }

        public static byte[] Decompress(byte[] inputBytes)
        {
            byte[] properties = new byte[5];
            Array.Copy(inputBytes, properties, 5);
            long outSize = BitConverter.ToInt64(inputBytes, 5);
            byte[] result = new byte[outSize];
            using (MemoryStream packed = new MemoryStream(inputBytes, 13, inputBytes.Length - 13))
            using (LzmaStream lzma = new LzmaStream(properties, packed, inputBytes.Length - 13, outSize))
            {
                int done = 0;
                while (done < outSize)
                {
                    int n = lzma.Read(result, done, (int)(outSize - done));
                    if (n <= 0)
                        throw new InvalidDataException("LZMA data ends early");
                    done += n;
                }
            }
            return result;
        }
    }
}
