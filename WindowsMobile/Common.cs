using System;
using System.IO;
using System.Runtime.Serialization.Formatters.Binary;

namespace WindowsMobile
{
    /// <summary>Keeps backup data (tables, lists, errors) in files on the computer.</summary>
    public static class Common
    {
        /// <summary>Writes the object to the file; false when it cannot be written.</summary>
        public static bool Serialize<T>(string path, T obj)
        {
            try
            {
                using (FileStream fs = new FileStream(path, FileMode.Create, FileAccess.Write))
                {
                    new BinaryFormatter().Serialize(fs, obj);
                }
                return true;
            }
            catch (Exception ex)
            {
                Console.WriteLine(ex.Message);
                return false;
            }
        }

        /// <summary>Reads an object written by Serialize; the default of T when that fails.</summary>
        public static T Deserialize<T>(string path)
        {
            try
            {
                using (FileStream fs = new FileStream(path, FileMode.Open, FileAccess.Read))
                {
                    return (T)new BinaryFormatter().Deserialize(fs);
                }
            }
            catch (Exception ex)
            {
                Console.WriteLine(ex.Message);
                return default(T);
            }
        }
    }
}
