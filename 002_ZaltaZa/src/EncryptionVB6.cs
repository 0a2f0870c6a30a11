/*
 * Shifts each character's code by a fixed key of 73: Encrypt adds it and Decrypt subtracts it. For
 * example, 'A' (65) becomes code 138 and back. An empty input returns null, since the result
 * starts as null.
 */
using System;

namespace ZaltaZa
{
    public class EncryptionVB6
    {
        public EncryptionVB6()
        {

        }
        public static string Encrypt(string Name)
        {
            int i;
            string s2;
            string str = null;
            long key;
            key = 73;

            for (i = 0; i < Name.Length; i++)
            {
                s2 = Convert.ToInt32(Convert.ToChar(Name.Substring(i, 1)) + key).ToString();

                str = str + Convert.ToChar(Convert.ToInt32(s2));
            }

            return str;
        }

        public static string Decrypt(string Name)
        {
            int i;
            string s2;
            string str = null;
            long key;

            key = 73;

            for (i = 0; i < Name.Length; i++)
            {
                // A character below code 73 gives a negative value, and Convert.ToChar then throws
                // OverflowException.
                s2 = Convert.ToInt32(Convert.ToChar(Name.Substring(i, 1)) - key).ToString();
                str = str + Convert.ToChar(Convert.ToInt32(s2));
            }
            return str;
        }
    }
}
