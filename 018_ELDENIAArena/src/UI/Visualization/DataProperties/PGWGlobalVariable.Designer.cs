using System.CodeDom.Compiler;
using System.ComponentModel;
using System.Diagnostics;
using System.Globalization;
using System.Resources;

namespace ELDENIA.Arena.UI.Visualization.DataProperties
{
	[DebuggerNonUserCode, GeneratedCode("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0")]
	internal class PGWGlobalVariable
	{
		private static ResourceManager resourceMan;

		private static CultureInfo resourceCulture;

		[EditorBrowsable(EditorBrowsableState.Advanced)]
		internal static ResourceManager ResourceManager {
			get {
				if (object.ReferenceEquals(resourceMan, null))
				{
					ResourceManager resourceManager = new ResourceManager("ELDENIA.Arena.UI.Visualization.DataProperties.PGWGlobalVariable", typeof(PGWGlobalVariable).Assembly);
					resourceMan = resourceManager;
				}
				return resourceMan;
			}
		}

		[EditorBrowsable(EditorBrowsableState.Advanced)]
		internal static CultureInfo Culture {
			get {
				return resourceCulture;
			}
			set {
				resourceCulture = value;
			}
		}

		internal static string Expression {
			get {
				return ResourceManager.GetString("Expression", resourceCulture);
			}
		}

		internal static string ExpressionDescription {
			get {
				return ResourceManager.GetString("ExpressionDescription", resourceCulture);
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

		internal static string Position {
			get {
				return ResourceManager.GetString("Position", resourceCulture);
			}
		}

		internal static string PositionDescription {
			get {
				return ResourceManager.GetString("PositionDescription", resourceCulture);
			}
		}

		internal static string PreviewImageSize {
			get {
				return ResourceManager.GetString("PreviewImageSize", resourceCulture);
			}
		}

		internal static string PreviewImageSizeDescription {
			get {
				return ResourceManager.GetString("PreviewImageSizeDescription", resourceCulture);
			}
		}

		internal static string PreviewState {
			get {
				return ResourceManager.GetString("PreviewState", resourceCulture);
			}
		}

		internal static string PreviewStateDescription {
			get {
				return ResourceManager.GetString("PreviewStateDescription", resourceCulture);
			}
		}

		internal static string PreviewValue {
			get {
				return ResourceManager.GetString("PreviewValue", resourceCulture);
			}
		}

		internal static string PreviewValueDescription {
			get {
				return ResourceManager.GetString("PreviewValueDescription", resourceCulture);
			}
		}

		internal static string Rotation {
			get {
				return ResourceManager.GetString("Rotation", resourceCulture);
			}
		}

		internal static string RotationDescription {
			get {
				return ResourceManager.GetString("RotationDescription", resourceCulture);
			}
		}

		internal static string Size {
			get {
				return ResourceManager.GetString("Size", resourceCulture);
			}
		}

		internal static string SizeDescription {
			get {
				return ResourceManager.GetString("SizeDescription", resourceCulture);
			}
		}

		internal static string StyleClass {
			get {
				return ResourceManager.GetString("StyleClass", resourceCulture);
			}
		}

		internal static string StyleClassDesciption {
			get {
				return ResourceManager.GetString("StyleClassDesciption", resourceCulture);
			}
		}

		internal PGWGlobalVariable()
		{
		}
	}
}
