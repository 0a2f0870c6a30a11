/*
 * Converts text to and from Base64 over its UTF-8 bytes; for example "abc" encodes to "YWJj" and
 * decodes back, and Decode throws FormatException for input that is not valid Base64.
 */
using System;
using System.Text;
using System.Security.Cryptography;

namespace ZaltaZa
{
    public class Base64
    {

        public static string Base64Encode(string plainText)
        {

            var EncPassword = System.Convert.ToBase64String(System.Text.Encoding.UTF8.GetBytes(plainText));
            return EncPassword;

        }

        public static string Base64Decode(string base64EncodedData)
        {

            var s = System.Convert.FromBase64String(base64EncodedData);
            return System.Text.Encoding.UTF8.GetString(s);

        }
    }
}
