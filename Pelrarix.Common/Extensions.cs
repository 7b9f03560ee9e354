using System;
using System.IO;
using System.Linq;
using System.Linq.Expressions;
using System.Security.Cryptography;
using System.Threading.Tasks;
using Newtonsoft.Json;
using NLog;

namespace Pelrarix.Common.Extensions
{
    public static class StringExtensions
    {
        public static bool IsNullOrWhiteSpace(this string text)
        {
            return string.IsNullOrWhiteSpace(text);
        }

        public static bool IsNotNullOrWhiteSpace(this string text)
        {
            return !string.IsNullOrWhiteSpace(text);
        }

        /// <summary>Whether the text is a full (rooted) path without invalid characters.</summary>
        public static bool IsPathValid(this string path)
        {
            return path.IsNotNullOrWhiteSpace() && path.IndexOfAny(Path.GetInvalidPathChars()) < 0 && Path.IsPathRooted(path);
        }

        /// <summary>The Levenshtein distance: the fewest insertions, deletions and substitutions that turn one text into the other.</summary>
        public static int CheckLevenshteinDistance(this string text, string other)
        {
            var previous = Enumerable.Range(0, other.Length + 1).ToArray();
            for (var i = 1; i <= text.Length; i++)
            {
                var current = new int[other.Length + 1];
                current[0] = i;
                for (var j = 1; j <= other.Length; j++)
                {
                    current[j] = Math.Min(Math.Min(current[j - 1], previous[j]) + 1, previous[j - 1] + (text[i - 1] == other[j - 1] ? 0 : 1));
                }
                previous = current;
            }
            return previous[other.Length];
        }
    }
}

namespace Pelrarix.Common.Serializer
{
    public static class Json
    {
        /// <summary>The serializer settings (a new copy each time, so a caller may change its own).</summary>
        public static JsonSerializerSettings Settings
        {
            get { return new JsonSerializerSettings(); }
        }

        public static T Deserialize<T>(this string json)
        {
            return JsonConvert.DeserializeObject<T>(json, Settings);
        }

        /// <summary>Reads a JSON string value.</summary>
        public static string Deserialize(this string json)
        {
            return Deserialize<string>(json);
        }

        public static string ToJson(this object obj)
        {
            return JsonConvert.SerializeObject(obj, Settings);
        }

        public static string ToDefaultJson(this object obj)
        {
            return JsonConvert.SerializeObject(obj);
        }
    }
}

namespace Pelrarix.Common.EnsureThat
{
    public class Param<T>
    {
        public Param(string name, T value)
        {
            Name = name;
            Value = value;
        }

        public string Name { get; private set; }
        public T Value { get; private set; }
    }

    public static class Ensure
    {
        public static Param<T> That<T>(T value, Expression<Func<T>> expression)
        {
            return new Param<T>(((MemberExpression)expression.Body).Member.Name, value);
        }

        public static Param<string> IsNotNullOrWhiteSpace(this Param<string> param)
        {
            if (string.IsNullOrWhiteSpace(param.Value)) throw new ArgumentException("Value can not be null or empty", param.Name);
            return param;
        }

        public static Param<T> IsNotNull<T>(this Param<T> param) where T : class
        {
            if (param.Value == null) throw new ArgumentNullException(param.Name);
            return param;
        }
    }
}

namespace Pelrarix.Common.Encryption
{
    /// <summary>
    /// Authenticated encryption with a password: AES-256-CBC, then HMAC-SHA256 over salts, IV and cipher text.
    /// Layout: crypt salt (16) | auth salt (16) | IV (16) | cipher text | tag (32); keys from PBKDF2 (10000 rounds).
    /// </summary>
    public static class AESThenHMAC
    {
        private const int SaltSize = 16;
        private const int TagSize = 32;

        public static byte[] SimpleEncryptWithPassword(byte[] secret, string password)
        {
            var cryptSalt = Random(SaltSize);
            var authSalt = Random(SaltSize);
            using (var aes = Aes.Create())
            {
                aes.Key = Key(password, cryptSalt);
                aes.GenerateIV();
                byte[] cipher;
                using (var encryptor = aes.CreateEncryptor())
                {
                    cipher = encryptor.TransformFinalBlock(secret, 0, secret.Length);
                }
                var body = cryptSalt.Concat(authSalt).Concat(aes.IV).Concat(cipher).ToArray();
                using (var hmac = new HMACSHA256(Key(password, authSalt)))
                {
                    return body.Concat(hmac.ComputeHash(body)).ToArray();
                }
            }
        }

        /// <summary>The secret, or null when the message was not made with this password or was changed.</summary>
        public static byte[] SimpleDecryptWithPassword(byte[] encrypted, string password)
        {
            var header = SaltSize * 2 + 16;
            if (encrypted == null || encrypted.Length < header + TagSize) return null;
            var body = encrypted.Take(encrypted.Length - TagSize).ToArray();
            using (var hmac = new HMACSHA256(Key(password, encrypted.Skip(SaltSize).Take(SaltSize).ToArray())))
            {
                var tag = hmac.ComputeHash(body);
                var difference = 0;
                for (var i = 0; i < TagSize; i++) difference |= tag[i] ^ encrypted[body.Length + i];
                if (difference != 0) return null;
            }
            using (var aes = Aes.Create())
            {
                aes.Key = Key(password, encrypted.Take(SaltSize).ToArray());
                aes.IV = encrypted.Skip(SaltSize * 2).Take(16).ToArray();
                using (var decryptor = aes.CreateDecryptor())
                {
                    return decryptor.TransformFinalBlock(body, header, body.Length - header);
                }
            }
        }

        private static byte[] Key(string password, byte[] salt)
        {
            using (var derive = new Rfc2898DeriveBytes(password, salt, 10000))
            {
                return derive.GetBytes(32);
            }
        }

        private static byte[] Random(int size)
        {
            var bytes = new byte[size];
            using (var random = RandomNumberGenerator.Create())
            {
                random.GetBytes(bytes);
            }
            return bytes;
        }
    }
}

namespace Pelrarix.Common.TPL
{
    public static class AsyncHelper
    {
        private static readonly Logger Logger = LogManager.GetLogger("AsyncHelper");

        /// <summary>Runs an asynchronous method to its end on the thread pool and waits for it.</summary>
        public static void RunSync(Func<Task> func)
        {
            Task.Run(func).GetAwaiter().GetResult();
        }

        /// <summary>Logs the task's exception if it fails; returns the same task.</summary>
        public static Task LogExceptions(this Task task)
        {
            task.ContinueWith(t => Logger.Error(t.Exception.GetBaseException(), "Task failed"), TaskContinuationOptions.OnlyOnFaulted);
            return task;
        }
    }
}
