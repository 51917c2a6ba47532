using System;
using System.Security.Cryptography;
using System.Text;

namespace BeldeNo.Net
{
    public static class SecurityHelper
    {
        /// <summary>
        /// The service's v4 password digest: upper-case hexadecimal SHA-1 of the UTF-8 bytes of
        /// "fetion.com.cn:" followed by the password.
        /// </summary>
        public static string EncryptV4(string Password)
        {
            return Convert.ToHexString(SHA1.HashData(Encoding.UTF8.GetBytes("fetion.com.cn:" + Password)));
        }
    }
}
