// Stand-in for Westwind.Utilities.Configuration (AppConfiguration, ConfigurationFileConfigurationProvider<T>,
// IConfigurationProvider), which no registry serves. Only the members the callers use: the public
// read/write settings of an AppConfiguration are kept as <add key value/> entries of one section in
// the named XML file, so they survive a restart.
using System;
using System.ComponentModel;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Security.Cryptography;
using System.Text;
using System.Xml;

namespace Westwind.Utilities.Configuration
{
    public interface IConfigurationProvider
    {
        bool Read(AppConfiguration config);
        bool Write(AppConfiguration config);
    }

    public abstract class AppConfiguration
    {
        public IConfigurationProvider Provider { get; set; }

        /// <summary>Creates the provider (OnCreateDefaultProvider) and reads the settings from it.
        /// A file that cannot be parsed throws.</summary>
        public void Initialize()
        {
            Provider = OnCreateDefaultProvider(GetType().Name, null);
            Provider.Read(this);
        }

        /// <summary>Writes the current settings through the provider.</summary>
        public bool Write()
        {
            return Provider.Write(this);
        }

        /// <summary>Default: a file named after the section beside the program.</summary>
        protected virtual IConfigurationProvider OnCreateDefaultProvider(string sectionName, object configData)
        {
            var type = typeof(ConfigurationFileConfigurationProvider<>).MakeGenericType(GetType());
            object provider = Activator.CreateInstance(type);
            type.GetProperty("ConfigurationSection").SetValue(provider, sectionName, null);
            type.GetProperty("ConfigurationFile").SetValue(provider, Path.Combine(AppDomain.CurrentDomain.BaseDirectory, sectionName + ".config"), null);
            return (IConfigurationProvider)provider;
        }

        internal PropertyInfo[] SettingProperties()
        {
            return GetType().GetProperties(BindingFlags.Public | BindingFlags.Instance)
                .Where(p => p.CanRead && p.CanWrite && p.GetIndexParameters().Length == 0
                            && p.Name != "Provider"
                            && TypeDescriptor.GetConverter(p.PropertyType).CanConvertFrom(typeof(string)))
                .ToArray();
        }
    }

    public class ConfigurationFileConfigurationProvider<TAppConfiguration> : IConfigurationProvider
        where TAppConfiguration : AppConfiguration
    {
        public string ConfigurationFile { get; set; }
        public string ConfigurationSection { get; set; }
        public string EncryptionKey { get; set; }
        /// <summary>Comma-separated property names stored encrypted with EncryptionKey.</summary>
        public string PropertiesToEncrypt { get; set; }

        /// <summary>Reads the section into config; without the file or section config keeps its values.</summary>
        public bool Read(AppConfiguration config)
        {
            if (!File.Exists(ConfigurationFile))
                return false;

            var doc = new XmlDocument();
            doc.Load(ConfigurationFile);
            var section = doc.DocumentElement.SelectSingleNode(ConfigurationSection);
            if (section == null)
                return false;

            var props = config.SettingProperties().ToDictionary(p => p.Name);
            foreach (XmlElement add in section.SelectNodes("add"))
            {
                PropertyInfo prop;
                if (!props.TryGetValue(add.GetAttribute("key"), out prop)) continue;
                string value = add.GetAttribute("value");
                if (IsEncrypted(prop.Name)) value = Decrypt(value);
                prop.SetValue(config, TypeDescriptor.GetConverter(prop.PropertyType).ConvertFromInvariantString(value), null);
            }
            return true;
        }

        /// <summary>Writes every setting into the section, keeping the rest of the file.</summary>
        public bool Write(AppConfiguration config)
        {
            var doc = new XmlDocument();
            if (File.Exists(ConfigurationFile))
                doc.Load(ConfigurationFile);
            else
                doc.AppendChild(doc.CreateElement("configuration"));

            var section = doc.DocumentElement.SelectSingleNode(ConfigurationSection);
            if (section == null)
                section = doc.DocumentElement.AppendChild(doc.CreateElement(ConfigurationSection));
            section.RemoveAll();

            foreach (var prop in config.SettingProperties())
            {
                object raw = prop.GetValue(config, null);
                string value = raw == null ? "" : TypeDescriptor.GetConverter(prop.PropertyType).ConvertToInvariantString(raw);
                if (IsEncrypted(prop.Name)) value = Encrypt(value);
                var add = doc.CreateElement("add");
                add.SetAttribute("key", prop.Name);
                add.SetAttribute("value", value);
                section.AppendChild(add);
            }

            var dir = Path.GetDirectoryName(Path.GetFullPath(ConfigurationFile));
            Directory.CreateDirectory(dir);
            doc.Save(ConfigurationFile);
            return true;
        }

        private bool IsEncrypted(string name)
        {
            return !string.IsNullOrEmpty(PropertiesToEncrypt) &&
                   PropertiesToEncrypt.Split(',').Any(s => s.Trim() == name);
        }

        private SymmetricAlgorithm CreateCipher()
        {
            var aes = Aes.Create();
            using (var sha = SHA256.Create())
                aes.Key = sha.ComputeHash(Encoding.UTF8.GetBytes(EncryptionKey ?? ""));
            aes.IV = new byte[16];
            return aes;
        }

        private string Encrypt(string value)
        {
            using (var aes = CreateCipher())
            using (var enc = aes.CreateEncryptor())
            {
                var data = Encoding.UTF8.GetBytes(value);
                return Convert.ToBase64String(enc.TransformFinalBlock(data, 0, data.Length));
            }
        }

        private string Decrypt(string value)
        {
            if (string.IsNullOrEmpty(value)) return value;
            using (var aes = CreateCipher())
            using (var dec = aes.CreateDecryptor())
            {
                var data = Convert.FromBase64String(value);
                return Encoding.UTF8.GetString(dec.TransformFinalBlock(data, 0, data.Length));
            }
        }
    }
}
