/*
 * Describes one plugin, stored as a subkey under a fixed registry path. The path is read from the
 * current user's hive or, when it is missing there, from the local machine. Each instance takes
 * its name from the subkey and its DLL file name from the subkey's default value. Every value in
 * the subkey is cached in a dictionary that GetProperty reads. Static helpers list the subkeys or
 * search them by ATR, and WriteProperty updates both the cache and the registry. DllFullPath
 * places the DLL next to the running assembly, and Valid and FileVersion depend on that path.
 */
using System;
using System.Diagnostics;
using System.Collections.Generic;
using Microsoft.Win32;
using System.IO;
using it.cyberia.util.log;

namespace ZapCard.plugin
{
	public class PluginInfo {
		private const string KEY_PLUGINS = @"Software\Cyberia\ZapCard\Plugins";
        private Dictionary<string, object> m_Properties = null;

        private string m_DllName = null;

        private string m_Name = null;

        /// <summary>
        /// The local machine is used only when the current-user key does not exist at all. An
        /// existing but empty user key hides the machine entries.
        /// </summary>
        protected static RegistryKey OpenRootKey() {
            RegistryKey rk = Registry.CurrentUser.OpenSubKey(KEY_PLUGINS);
			if(rk == null){
				rk = Registry.LocalMachine.OpenSubKey(KEY_PLUGINS);
			}
			return rk;
		}

        protected PluginInfo(RegistryKey key) {
            if (key == null) {
                throw new Exception("Invalid plugin key");
            }

            Initialize(key);
        }

        /// <summary>
        /// Example: a key named "...\Plugins\Foo" gives the name "Foo". The key's default value is
        /// required, because it names the plugin DLL.
        /// </summary>
        private void Initialize(RegistryKey key) {

            // Extract name
            m_Name = key.Name.Substring(key.Name.LastIndexOf('\\') + 1);

            // Initilize properties
            m_Properties = new Dictionary<string, object>();

            // Initialize dll name
            if (key != null) {
                m_DllName = key.GetValue("").ToString();

                InitializeProperties(key);
            }
        }

        public PluginInfo(string name) {
            RegistryKey root = OpenRootKey();
            if (root == null) {
                throw new Exception("Invalid root key");
            }

            RegistryKey key = root.OpenSubKey(name);
            if (key == null) {
                throw new Exception(string.Format("Plugin {0} not found", name));
            }

            Initialize(key);
        }

        public object GetProperty(string name, object defaultValue) {
            if (!m_Properties.ContainsKey(name)) {
                return defaultValue;
            }
            return m_Properties[name];
        }
        
        /// <summary>
        /// Every value name is copied, including the default value. Later GetProperty calls
        /// therefore see the registry contents as they were at construction.
        /// </summary>
        private void InitializeProperties(RegistryKey key) {
            foreach (string name in key.GetValueNames()) {
                m_Properties[name] = key.GetValue(name);

            }
        }


        /// <summary>
        /// A "Name" value in the key overrides the subkey name. Equals and GetHashCode compare
        /// through this property, but WriteProperty opens the subkey by the subkey name.
        /// </summary>
        public string Name { get { return GetProperty("Name", m_Name).ToString(); } }
        public string ATR { get { return GetProperty("ATR", "").ToString(); } }
        public string DllName { get { return m_DllName; } }

        public string DllFullPath {
	        get {
	            string assemblyLocation = System.Reflection.Assembly.GetExecutingAssembly().Location;
	
	            return Path.Combine(
	                Path.GetDirectoryName(assemblyLocation),
	                m_DllName);
	        }
        }

        /// <summary>
        /// A missing value counts as enabled, and any stored value other than 1 counts as disabled.
        /// The setter stores 1 or 0 in both the cache and the registry.
        /// </summary>
        public bool Enabled { 
        	set { 
        		WriteProperty("Enabled", value ?	1 : 0); 
        	} 
        	get { 
        		return (int)GetProperty("Enabled", 1) == 1; 
        	} 
        }
        public bool Valid { get { return IsValid(DllFullPath); } }
		public static PluginInfo FindPluginFromATR(string atr){
        	return FindPlugin("ATR", atr);
		}

        /// <summary>
        /// Returns a PluginInfo for the first subkey whose named value, read as a string, equals
        /// the given value. A missing value reads as an empty string. A null value matches the
        /// first subkey that opens. Null is returned when nothing matches or the root key is
        /// absent.
        /// </summary>
        private static PluginInfo FindPlugin(string valueName, object value) {
            RegistryKey root = OpenRootKey();
            if (root == null) {
                return null;
            }

            foreach (string s in root.GetSubKeyNames()) {
                RegistryKey rk = root.OpenSubKey(s);
                if (rk != null) {

                    // keyValue representation
                    string keyValue = rk.GetValue(valueName, "").ToString();

                    // Match value with keyValue
                    if ((keyValue != null && keyValue.Equals(value)) || (value == null)) {
                        PluginInfo pi = new PluginInfo(rk);
                        rk.Close();
                        return pi;
                    } else {
                        rk.Close();
                    }
                }
            }

            return null;
        }

        /// <summary>
        /// The cache is updated before the subkey is opened for writing. After a false result, the
        /// in-memory value can therefore differ from the registry.
        /// </summary>
        public bool WriteProperty(string propName, object propValue) {
            RegistryKey root = OpenRootKey();
            if (root == null) {
                return false;
            }

            try {

                // Update in memory property value
                m_Properties[propName] = propValue;


                // Open property value
                RegistryKey key = root.OpenSubKey(m_Name, true);
                if (key == null) {
                    return false;
                }

                key.SetValue(propName, propValue);

                key.Close();
            } catch (Exception) {
                return false;
            }

            return true;
        }

        /// <summary>
        /// Keyed by subkey name, not by the Name property. Returns null when the root key is
        /// missing and an empty dictionary when it has no subkeys.
        /// </summary>
        public static Dictionary<string, PluginInfo> EnumPlugins() {
            RegistryKey root = OpenRootKey();
            if (root == null) {
                return null;
            }

            Dictionary<string, PluginInfo> plugins = new Dictionary<string, PluginInfo>();

            foreach (string keyName in GetPluginsNames()) {
                RegistryKey key = root.OpenSubKey(keyName);
                if (key != null) {
                    plugins[keyName] = new PluginInfo(key);
                }
            }

            return plugins;
        }

        public static string[] GetPluginsNames() {
            RegistryKey root = OpenRootKey();
            if (root == null) {
                return null;
            }

            return root.GetSubKeyNames();
        }

        public static bool IsValid(string fileName) {
            return File.Exists(fileName);
        }
        
        /// <summary>
        /// Returns an empty string for a disabled plugin, and also when the version lookup throws
        /// instead of letting that exception out.
        /// </summary>
        public string FileVersion {
            get {
            	if(!Enabled){
            		return "";
            	}
                try {
                    FileVersionInfo fvi = FileVersionInfo.GetVersionInfo(DllFullPath);
                    return fvi.FileVersion;
                } catch (Exception) {
                    return "";
                }
            }
        }

        public override int GetHashCode() {
            return this.Name.GetHashCode();
        }

        public override bool Equals(object obj) {
            // Not the same type!
            if (!(obj is PluginInfo)) {
                return false;
            }

            return this.Name.Equals(((PluginInfo)obj).Name);
        }
    }
}
