using System.CodeDom.Compiler;
using System.ComponentModel;
using System.Diagnostics;
using System.Globalization;
using System.Resources;
using System.Runtime.CompilerServices;

namespace VideoConverter.Properties
{
    [ GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "17.0.0.0") ]
    [ DebuggerNonUserCodeAttribute() ]
    [ CompilerGeneratedAttribute() ]
    internal class Resources {
        
        private static ResourceManager resourceMan;
        
        private static CultureInfo resourceCulture;
        
        internal Resources() {
        }
        
        [ EditorBrowsableAttribute(EditorBrowsableState.Advanced) ]
        internal static ResourceManager ResourceManager {
            get {
                if ((resourceMan == null)) {
                    ResourceManager temp = new ResourceManager("VideoConverter.Properties.Resources", typeof(Resources).Assembly);
                    resourceMan = temp;
                }
                return resourceMan;
            }
        }
        
        [ EditorBrowsableAttribute(EditorBrowsableState.Advanced) ]
        internal static CultureInfo Culture {
            get {
                return resourceCulture;
            }
            set {
                resourceCulture = value;
            }
        }
        
        internal static string FirstInstallTime {
            get {
                return ResourceManager.GetString("FirstInstallTime", resourceCulture);
            }
        }
        
        internal static byte[] format {
            get {
                object obj = ResourceManager.GetObject("format", resourceCulture);
                return ((byte[])(obj));
            }
        }
    }
}
