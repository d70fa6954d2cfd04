/*
 * Creates a plugin object from the assembly named in a PluginInfo. Create returns null when the
 * info is null, when the plugin is disabled, or when its DLL file is missing. Otherwise it loads
 * the file by full path and scans the exported types for one that implements the requested
 * interface and has a constructor taking a PluginInfo. If loading or construction fails, the
 * failure is logged and null is returned.
 */
using System;
using System.Reflection;
using it.cyberia.util.log;

namespace ZapCard.plugin
{
	public static class PluginFactory {


        public static object Create(PluginInfo pluginInfo, Type interfaceToLoad) {
            if (pluginInfo == null) {
                return null;
            }

            if (!pluginInfo.Enabled || !pluginInfo.Valid) {
                return null;
            }

            // Pfad belegen
            string dllName = pluginInfo.DllFullPath;

            try {
                // Assembly laden
                Assembly assembly = Assembly.LoadFile(dllName);
        
                if (assembly == null) {
                    return false;
                }

                object	res = null;
                
                // The loop does not stop at the first match, so when several exported types
                // qualify, the last one constructed is returned. GetInterface matches on the
                // interface's simple name only.
                foreach (Type t in assembly.GetExportedTypes()) {
		            Type interf = t.GetInterface(interfaceToLoad.Name);

		            if (interf != null) {

		                ConstructorInfo ci = t.GetConstructor(new Type[] { typeof(PluginInfo) });
		                if (ci != null) {
		                    res = ci.Invoke(new object[] { pluginInfo});

		                }

		            }
		        }

               	if(res != null){
               		Dump.Info("Plugin creato. pluginName={0}, pluginType={1}", pluginInfo.Name, res.GetType().Name);
				} else {
               		Dump.Error("Creazione plugin faliita: res==null, pluginName={0}", pluginInfo.Name);
				}

                


                return res;

            } catch (Exception ex) {
           		Dump.Error("Creazione plugin fallita, pluginName={1}, dllName={0}", ex, dllName, pluginInfo.Name);
                return null;
            }
        }
    }
}
