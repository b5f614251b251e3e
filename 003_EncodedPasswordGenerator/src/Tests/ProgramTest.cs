/*
 * Runs the program's entry point with a password line and an empty line as console input, captures
 * everything it prints, and checks that the password comes back decrypted while never being
 * printed as the encrypted string.
 */
using System;
using System.IO;
using NUnit.Framework;

namespace EncodedPasswordGenerator.Tests {
    [TestFixture]
    public class ProgramTest {
        [Test]
        public void TypedPasswordIsEncodedAndDecoded() {
            TextReader stdin = Console.In;
            TextWriter stdout = Console.Out;
            StringWriter output = new StringWriter();
            Console.SetIn(new StringReader("s3cret pw" + Environment.NewLine + Environment.NewLine));
            Console.SetOut(output);
            try {
                typeof(Program).Assembly.EntryPoint.Invoke(null, new object[] { new string[0] });
            }
            finally {
                // The console streams are restored in finally, so a failing run still leaves later
                // tests with the real console.
                Console.SetIn(stdin);
                Console.SetOut(stdout);
            }
            StringAssert.DoesNotContain("encrypted password string: s3cret pw", output.ToString());
            StringAssert.Contains("Your decrypted password string: s3cret pw", output.ToString());
            StringAssert.Contains("Your password was successfully encrypted then decrypted.", output.ToString());
        }
    }
}
