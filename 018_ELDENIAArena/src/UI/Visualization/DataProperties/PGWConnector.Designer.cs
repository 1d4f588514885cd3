namespace ELDENIA.Arena.UI.Visualization.DataProperties {
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0")]
    [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
    internal class PGWConnector {
        
        private static global::System.Resources.ResourceManager resourceMan;
        
        private static global::System.Globalization.CultureInfo resourceCulture;
        
        [global::System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")]
        internal PGWConnector() {
        }
        
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        internal static global::System.Resources.ResourceManager ResourceManager {
            get {
                if (object.ReferenceEquals(resourceMan, null)) {
                    global::System.Resources.ResourceManager temp = new global::System.Resources.ResourceManager("ELDENIA.Arena.UI.Visualization.DataProperties.PGWConnector", typeof(PGWConnector).Assembly);
                    resourceMan = temp;
                }
                return resourceMan;
            }
        }
        
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        internal static global::System.Globalization.CultureInfo Culture {
            get {
                return resourceCulture;
            }
            set {
                resourceCulture = value;
            }
        }
        
        internal static string Color {
            get {
                return ResourceManager.GetString("Color", resourceCulture);
            }
        }
        
        internal static string ColorDescription {
            get {
                return ResourceManager.GetString("ColorDescription", resourceCulture);
            }
        }
        
        internal static string LinePatternBitmapFile {
            get {
                return ResourceManager.GetString("LinePatternBitmapFile", resourceCulture);
            }
        }
        
        internal static string LinePatternBitmapFileDescription {
            get {
                return ResourceManager.GetString("LinePatternBitmapFileDescription", resourceCulture);
            }
        }
        
        internal static string LinePatternOffset {
            get {
                return ResourceManager.GetString("LinePatternOffset", resourceCulture);
            }
        }
        
        internal static string LinePatternOffsetDescription {
            get {
                return ResourceManager.GetString("LinePatternOffsetDescription", resourceCulture);
            }
        }
        
        internal static string LinePatternWidth {
            get {
                return ResourceManager.GetString("LinePatternWidth", resourceCulture);
            }
        }
        
        internal static string LinePatternWidthDescription {
            get {
                return ResourceManager.GetString("LinePatternWidthDescription", resourceCulture);
            }
        }
        
        internal static string Locked {
            get {
                return ResourceManager.GetString("Locked", resourceCulture);
            }
        }
        
        internal static string LockedDescription {
            get {
                return ResourceManager.GetString("LockedDescription", resourceCulture);
            }
        }
        
        internal static string Name {
            get {
                return ResourceManager.GetString("Name", resourceCulture);
            }
        }
        
        internal static string NameDescription {
            get {
                return ResourceManager.GetString("NameDescription", resourceCulture);
            }
        }
        
        internal static string Points {
            get {
                return ResourceManager.GetString("Points", resourceCulture);
            }
        }
        
        internal static string PointsDescription {
            get {
                return ResourceManager.GetString("PointsDescription", resourceCulture);
            }
        }
        
        internal static string StationFrom {
            get {
                return ResourceManager.GetString("StationFrom", resourceCulture);
            }
        }
        
        internal static string StationFromDescription {
            get {
                return ResourceManager.GetString("StationFromDescription", resourceCulture);
            }
        }
        
        internal static string StationTo {
            get {
                return ResourceManager.GetString("StationTo", resourceCulture);
            }
        }
        
        internal static string StationToDescription {
            get {
                return ResourceManager.GetString("StationToDescription", resourceCulture);
            }
        }
    }
}
