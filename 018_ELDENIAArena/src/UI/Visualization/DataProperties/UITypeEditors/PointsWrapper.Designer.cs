namespace ELDENIA.Arena.UI.Visualization.DataProperties.UITypeEditors {
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0")]
    [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
    [global::System.Runtime.CompilerServices.CompilerGeneratedAttribute()]
    internal class PointsWrapper {
        
        private static global::System.Resources.ResourceManager resourceMan;
        
        private static global::System.Globalization.CultureInfo resourceCulture;
        
        [global::System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")]
        internal PointsWrapper() {
        }
        
        /// <summary>
        ///   Returns the cached ResourceManager instance used by this class.
        /// </summary>
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        internal static global::System.Resources.ResourceManager ResourceManager {
            get {
                if (object.ReferenceEquals(resourceMan, null)) {
                    global::System.Resources.ResourceManager temp = new global::System.Resources.ResourceManager("ELDENIA.Arena.UI.Visualization.DataProperties.UITypeEditors.PointsWrapper", typeof(PointsWrapper).Assembly);
                    resourceMan = temp;
                }
                return resourceMan;
            }
        }
        
        /// <summary>
        ///   Overrides the current thread's CurrentUICulture property for all
        ///   resource lookups using this strongly typed resource class.
        /// </summary>
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        internal static global::System.Globalization.CultureInfo Culture {
            get {
                return resourceCulture;
            }
            set {
                resourceCulture = value;
            }
        }
        
        internal static string AbsoluteX {
            get {
                return ResourceManager.GetString("AbsoluteX", resourceCulture);
            }
        }
        
        internal static string AbsoluteXDescription {
            get {
                return ResourceManager.GetString("AbsoluteXDescription", resourceCulture);
            }
        }
        
        internal static string AbsoluteY {
            get {
                return ResourceManager.GetString("AbsoluteY", resourceCulture);
            }
        }
        
        internal static string AbsoluteYDescription {
            get {
                return ResourceManager.GetString("AbsoluteYDescription", resourceCulture);
            }
        }
        
        internal static string AbsoluteZ {
            get {
                return ResourceManager.GetString("AbsoluteZ", resourceCulture);
            }
        }
        
        internal static string AbsoluteZDescription {
            get {
                return ResourceManager.GetString("AbsoluteZDescription", resourceCulture);
            }
        }
        
        internal static string CatAbsPos {
            get {
                return ResourceManager.GetString("CatAbsPos", resourceCulture);
            }
        }
        
        internal static string CatRelPos {
            get {
                return ResourceManager.GetString("CatRelPos", resourceCulture);
            }
        }
        
        internal static string CatRotation {
            get {
                return ResourceManager.GetString("CatRotation", resourceCulture);
            }
        }
        
        internal static string RelativeX {
            get {
                return ResourceManager.GetString("RelativeX", resourceCulture);
            }
        }
        
        internal static string RelativeXDescription {
            get {
                return ResourceManager.GetString("RelativeXDescription", resourceCulture);
            }
        }
        
        internal static string RelativeY {
            get {
                return ResourceManager.GetString("RelativeY", resourceCulture);
            }
        }
        
        internal static string RelativeYDescription {
            get {
                return ResourceManager.GetString("RelativeYDescription", resourceCulture);
            }
        }
        
        internal static string RelativeZ {
            get {
                return ResourceManager.GetString("RelativeZ", resourceCulture);
            }
        }
        
        internal static string RelativeZDescription {
            get {
                return ResourceManager.GetString("RelativeZDescription", resourceCulture);
            }
        }
        
        internal static string RotationX {
            get {
                return ResourceManager.GetString("RotationX", resourceCulture);
            }
        }
        
        internal static string RotationXDescription {
            get {
                return ResourceManager.GetString("RotationXDescription", resourceCulture);
            }
        }
        
        internal static string RotationY {
            get {
                return ResourceManager.GetString("RotationY", resourceCulture);
            }
        }
        
        internal static string RotationYDescription {
            get {
                return ResourceManager.GetString("RotationYDescription", resourceCulture);
            }
        }
        
        internal static string RotationZ {
            get {
                return ResourceManager.GetString("RotationZ", resourceCulture);
            }
        }
        
        internal static string RotationZDescription {
            get {
                return ResourceManager.GetString("RotationZDescription", resourceCulture);
            }
        }
    }
}
