namespace MelmeNix.DtmRuntime.Fdt3.Resources
{
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "16.0.0.0")]
    [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
    [global::System.Runtime.CompilerServices.CompilerGeneratedAttribute()]
    internal class TopologyResources
    {
        private static global::System.Resources.ResourceManager resourceMan;

        private static global::System.Globalization.CultureInfo resourceCulture;

        [global::System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")]
        internal TopologyResources()
        {
        }

        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        internal static global::System.Resources.ResourceManager ResourceManager
        {
            get
            {
                if (object.ReferenceEquals(resourceMan, null))
                {
                    global::System.Resources.ResourceManager temp = new global::System.Resources.ResourceManager("MelmeNix.DtmRuntime.Fdt3.Resources.TopologyResources", typeof(TopologyResources).Assembly);
                    resourceMan = temp;
                }
                return resourceMan;
            }
        }

        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        internal static global::System.Globalization.CultureInfo Culture
        {
            get
            {
                return resourceCulture;
            }
            set
            {
                resourceCulture = value;
            }
        }

        internal static string Topology003
        {
            get
            {
                return ResourceManager.GetString("Topology003", resourceCulture);
            }
        }

        internal static string Topology004
        {
            get
            {
                return ResourceManager.GetString("Topology004", resourceCulture);
            }
        }

        internal static string Topology005
        {
            get
            {
                return ResourceManager.GetString("Topology005", resourceCulture);
            }
        }

        internal static string Topology006
        {
            get
            {
                return ResourceManager.GetString("Topology006", resourceCulture);
            }
        }

        internal static string Topology007
        {
            get
            {
                return ResourceManager.GetString("Topology007", resourceCulture);
            }
        }

        internal static string Topology008
        {
            get
            {
                return ResourceManager.GetString("Topology008", resourceCulture);
            }
        }

        internal static string Topology009
        {
            get
            {
                return ResourceManager.GetString("Topology009", resourceCulture);
            }
        }

        internal static string Topology013
        {
            get
            {
                return ResourceManager.GetString("Topology013", resourceCulture);
            }
        }

        internal static string Topology015
        {
            get
            {
                return ResourceManager.GetString("Topology015", resourceCulture);
            }
        }

        internal static string Topology016
        {
            get
            {
                return ResourceManager.GetString("Topology016", resourceCulture);
            }
        }

        internal static string Topology017
        {
            get
            {
                return ResourceManager.GetString("Topology017", resourceCulture);
            }
        }

        internal static string Topology018
        {
            get
            {
                return ResourceManager.GetString("Topology018", resourceCulture);
            }
        }

        internal static string Topology019
        {
            get
            {
                return ResourceManager.GetString("Topology019", resourceCulture);
            }
        }

        internal static string Topology021
        {
            get
            {
                return ResourceManager.GetString("Topology021", resourceCulture);
            }
        }

        internal static string Topology022
        {
            get
            {
                return ResourceManager.GetString("Topology022", resourceCulture);
            }
        }

        internal static string Topology023
        {
            get
            {
                return ResourceManager.GetString("Topology023", resourceCulture);
            }
        }

        internal static string Topology024
        {
            get
            {
                return ResourceManager.GetString("Topology024", resourceCulture);
            }
        }

        internal static string Topology025
        {
            get
            {
                return ResourceManager.GetString("Topology025", resourceCulture);
            }
        }

        internal static string Topology026
        {
            get
            {
                return ResourceManager.GetString("Topology026", resourceCulture);
            }
        }

        internal static string Topology028
        {
            get
            {
                return ResourceManager.GetString("Topology028", resourceCulture);
            }
        }

        internal static string Topology029
        {
            get
            {
                return ResourceManager.GetString("Topology029", resourceCulture);
            }
        }

        internal static string Topology030
        {
            get
            {
                return ResourceManager.GetString("Topology030", resourceCulture);
            }
        }

        internal static string Topology031
        {
            get
            {
                return ResourceManager.GetString("Topology031", resourceCulture);
            }
        }

        internal static string Topology032
        {
            get
            {
                return ResourceManager.GetString("Topology032", resourceCulture);
            }
        }

        internal static string Topology038
        {
            get
            {
                return ResourceManager.GetString("Topology038", resourceCulture);
            }
        }

        internal static string Topology039
        {
            get
            {
                return ResourceManager.GetString("Topology039", resourceCulture);
            }
        }

        internal static string Topology040
        {
            get
            {
                return ResourceManager.GetString("Topology040", resourceCulture);
            }
        }

        internal static string Topology041
        {
            get
            {
                return ResourceManager.GetString("Topology041", resourceCulture);
            }
        }

        internal static string Topology042
        {
            get
            {
                return ResourceManager.GetString("Topology042", resourceCulture);
            }
        }

        internal static string Topology043
        {
            get
            {
                return ResourceManager.GetString("Topology043", resourceCulture);
            }
        }

        internal static string TopologyBase001
        {
            get
            {
                return ResourceManager.GetString("TopologyBase001", resourceCulture);
            }
        }

        internal static string TopologySeperator
        {
            get
            {
                return ResourceManager.GetString("TopologySeperator", resourceCulture);
            }
        }
    }
}
