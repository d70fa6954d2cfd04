/*Rijndael algorithm*/

using System;
using System.IO;
using System.Security.Cryptography;
using System.Text;

namespace AlmeDex.OBVARIX.Rijndael
{
    public class RijndaelAlg
    {
        public static string eKey = ""; // ключ шифрования, конфигурируемый
        /// <summary>
        /// Шифрование
        /// </summary>
        /// <param name="data">данные для шифрования</param>
        /// <returns>зашифрованные данные</returns>
        public static string EncryptData(string data)
        {
            if (string.IsNullOrEmpty(data)) return ""; // если шифрование с пустой строки

            RijndaelManaged rijn = new RijndaelManaged();
            // если ключа шифрования не задан, используем ключ по умолчанию
            rijn.Key = string.IsNullOrEmpty(eKey) ? Key : Encoding.ASCII.GetBytes(eKey);
            rijn.IV = IV;
            rijn.Padding = PaddingMode.PKCS7;
            
            ICryptoTransform encryptor = rijn.CreateEncryptor(rijn.Key, rijn.IV);
            byte[] toEncrypt = new byte[data.Length * 2]; // под unicode - 2 байта на символ
            Buffer.BlockCopy(data.ToCharArray(), 0, toEncrypt, 0, toEncrypt.Length);
            MemoryStream msEncrypt = new MemoryStream();
            CryptoStream encr = new CryptoStream(msEncrypt, encryptor, CryptoStreamMode.Write);
            encr.Write(toEncrypt, 0, toEncrypt.Length);
            encr.Close();
            rijn.Dispose();

            return Convert.ToBase64String(msEncrypt.ToArray());
        }
        /// <summary>
        /// Дешифрование
        /// </summary>
        /// <param name="data">данные для дешифрования</param>
        /// <returns>дешифрованные данные</returns>
        public static string DeCryptData(string data)
        {
            if (string.IsNullOrEmpty(data)) return ""; // если не заполнены данные для дешифрования, возвращаем пустую строку
            data = data.TrimEnd(); // чистим строку от лишних символов

            RijndaelManaged rijn = new RijndaelManaged();
            // если ключа шифрования не задан, используем ключ по умолчанию
            rijn.Key = string.IsNullOrEmpty(eKey) ? Key : Encoding.ASCII.GetBytes(eKey);
            rijn.IV = IV;
            rijn.Padding = PaddingMode.PKCS7;

            ICryptoTransform decryptor = rijn.CreateDecryptor(rijn.Key, rijn.IV);
            byte[] data1 = new byte[0];
            try
            {
                data1 = Convert.FromBase64String(data); // если строка не в base64, длина не кратная 4
            }
            catch (Exception) // формируем подходящий набор данных
            {
                data1 = Encoding.UTF8.GetBytes(data);
            }
            MemoryStream msDecrypt = new MemoryStream();
            CryptoStream encr = new CryptoStream(msDecrypt, decryptor, CryptoStreamMode.Write);
            encr.Write(data1, 0, data1.Length);
            encr.Close();
            char[] charArray = new char[msDecrypt.ToArray().Length / 2]; // под unicode - 2 байта на символ
            Buffer.BlockCopy(msDecrypt.ToArray (), 0, charArray, 0, msDecrypt.ToArray().Length);
            rijn.Dispose();

            return new string(charArray);
        }
        /// <summary>
        /// заводской ключ для шифрования, если eKey = "", то данные шифруются этим ключом
        /// </summary>
        private static byte[] Key = { 0x00, 0x00, 0x00, 0x00, 0x00, 0x00, 0x00, 0x00, 0x00, 0x00, 0x00, 0x00, 0x00, 0x00, 0x00, 0x00, 0x00, 0x00, 0x00, 0x00, 0x00, 0x00, 0x00, 0x00, 0x00, 0x00, 0x00, 0x00, 0x00, 0x00, 0x00, 0x00 };
        private static byte[] IV = { 0x00, 0x00, 0x00, 0x00, 0x00, 0x00, 0x00, 0x00, 0x00, 0x00, 0x00, 0x00, 0x00, 0x00, 0x00, 0x00 };
    }
}
