/*
 * Reads all of a FileStream into memory and closes the caller's stream. It then runs the bytes
 * through SevenZipHelper's Compress or Decompress and writes the result to outFile, which
 * File.Create makes new or overwrites.
 */
using ICSharpCode.SharpZipLib.Zip;
using System;
using System.IO;
using System.Text; //ASCIIEncoding
using System.Web;

namespace IxneLia.SharedCodeCS.Util
{
    public class CompressionUtil
    {
    public static void compress7Z (FileStream fs, string outFile) {
       byte[] inputBytes;

       inputBytes = new Byte[fs.Length];
       fs.Read(inputBytes, 0,(int) inputBytes.Length);
       // The stream is closed here, so the caller must not use fs after either method returns.
       fs.Close();


       byte[] compressedBytes = SevenZipHelper.SevenZipHelper.Compress(inputBytes);

       //Store the compressed file bytes
        using (FileStream fs2 = File.Create(outFile))
        {
            fs2.Write(compressedBytes, 0, (int)compressedBytes.Length);
            fs2.Flush();
        }
    }
       public static void Decompress7Z( FileStream fs,  string outFile) {

        byte[] inputBytes;

        inputBytes = new Byte[fs.Length];
        fs.Read(inputBytes, 0, (int)inputBytes.Length);
        fs.Close();
                  
            byte[] inflatedBytes = SevenZipHelper.SevenZipHelper.Decompress(inputBytes);
                
            //Store the original zip file as bytes
        using (FileStream fs2 = File.Create(outFile))
        {
            fs2.Write(inflatedBytes, 0, (int)inflatedBytes.Length);
            fs2.Flush();
        }
       }
    }
}
