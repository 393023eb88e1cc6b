// Stand-in for the numeric ciphers of ObveRix.Cryptography / ProSys.Cryptography: a 32-bit value is
// scrambled with a key and written as 9 base-36 characters; Decrypt reverses Encrypt with seed 0.
using System;

namespace ObveRix.Cryptography
{
    public static class Numeric
    {
        private const string Digits = "0123456789ABCDEFGHIJKLMNOPQRSTUVWXYZ";
        private const uint Key = 0x9E3779B9;

        public static string Encrypt(int value)
        {
            return Encrypt(value, 0);
        }

        public static string Encrypt(int value, int seed)
        {
            ulong x = (uint)value ^ (Key * (uint)(seed + 1));
            char[] text = new char[9];
            for (int i = 8; i >= 0; i--, x /= 36)
                text[i] = Digits[(int)(x % 36)];
            return new string(text);
        }

        public static int Decrypt(string text)
        {
            ulong x = 0;
            foreach (char c in text.Trim().ToUpperInvariant())
                x = x * 36 + (ulong)Math.Max(0, Digits.IndexOf(c));
            return (int)((uint)x ^ Key);
        }
    }

    /// <summary>Text cipher of legacy firmware headers: hex pairs, each XORed with 0x55 plus its index.</summary>
    public static class String
    {
        public static string Decrypt(string text)
        {
            var plain = new global::System.Text.StringBuilder();
            for (int i = 0; i + 1 < text.Length; i += 2)
            {
                int c = Convert.ToInt32(text.Substring(i, 2), 16) ^ (0x55 + i / 2) & 0xFF;
                if (c == 0)
                    break;
                plain.Append((char)c);
            }
            return plain.ToString();
        }
    }
}

namespace ProSys.Cryptography
{
    public static class Numeric
    {
        public static string Encrypt(int value) { return ObveRix.Cryptography.Numeric.Encrypt(value); }
        public static string Encrypt(int value, int seed) { return ObveRix.Cryptography.Numeric.Encrypt(value, seed); }
        public static int Decrypt(string text) { return ObveRix.Cryptography.Numeric.Decrypt(text); }
    }
}

namespace ProSys.Utilities
{
    /// <summary>The namespace is imported by the protocol code; nothing in it is called.</summary>
    internal static class NamespaceHolder
    {
    }
}
