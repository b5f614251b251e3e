/*
 * Reads a password from the console, runs it through one PasswordEncoder to encrypt and then
 * decrypt it, prints each stage, and reports whether the round trip gave back the text that was
 * entered.
 */
using System;
using System.CodeDom;
using SlingshotLib;

namespace EncodedPasswordGenerator {
    class Program {
        static void Main(string[] args) {
            Console.Write("Enter a password: ");
            string myPassword = Console.ReadLine();
            Console.WriteLine("You entered this password: " + myPassword);
            PasswordEncoder passwordEncoder = new PasswordEncoder();
            string encryptedPassword = passwordEncoder.EncryptWithByteArray(myPassword);
            Console.WriteLine("Your encrypted password string: " + encryptedPassword);
            // Called on the same encoder after EncryptWithByteArray, with no input passed in.
            string decryptedPassword = passwordEncoder.DecryptWithByteArray();
            Console.WriteLine("Your decrypted password string: " + decryptedPassword);
            // string.Equals compares ordinally and case-sensitively, so "Abc" and "abc" count as a
            // mismatch.
            if (myPassword.Equals(decryptedPassword)) {
                Console.WriteLine("Your password was successfully encrypted then decrypted.");
            }
            else {
                Console.WriteLine("Error - passwords do not match.");
            }
            Console.WriteLine("Press Enter to Exit.");
            // Waits for Enter so the output stays visible before the program exits.
            Console.ReadLine();
        }
    }
}
