using System;
using ELDENIA.ADK.UI.Registration;

#region Constants (namespace ELDENIA.ADK.UI.Registration)

namespace ELDENIA.ADK.UI.Registration
{
	/// <summary>
	/// Add is 0 and cannot be tested as a bit, since HasFlag(Add) is true for any value. Update |
	/// Remove is 3.
	/// </summary>
	[Flags]
	public enum RegistryEntryAttributeAction : int
	{
		Add		= 0x00000000,
		Update	= 0x00000001,
		Remove	= 0x00000002
	}

	public enum RegistrationFlag : int
	{
		/// <summary>
		/// The only named value; no other number has a name here.
		/// </summary>
		Unregistered	= 0
	};

	/// <summary>
	/// Type of Service Startup specifications.
	/// </summary>
	public enum ServiceStartup
	{
		/// <summary>
		/// Start Service automatically when Package is Started.
		/// </summary>
		Auto = 0,

		/// <summary>
		/// Start Service only when requested.
		/// </summary>
		OnDemand = 1,

		/// <summary>
		/// Defer service startup control to the control wrapper (useful for dependencies).
		/// </summary>
		Manual = 2,

		/// <summary>
		/// The service is not started; the services overview cannot mark it to stop.
		/// </summary>
		Disabled = 3,

		/// <summary>
		/// Start Service when Package is Started, as Auto.
		/// </summary>
		Eager = 4,

		/// <summary>
		/// The default startup: as Auto.
		/// </summary>
		Default = 5
	}

	/// <summary>
    /// Defines the category of Document Extension associated with a DocumentExtensionAttribute.
    /// </summary>
	public enum DocumentExtensionCategory
	{
		/// <summary>
		/// Undefined is 4, not 0, so default(DocumentExtensionCategory) is Integration.
		/// </summary>
		Integration = 0,
		Project = 1,
		Library = 2,
		LibraryProject = 3,
		Undefined = 4,
		Other = 5,
		Archive = 6
	}

	/// <summary>
	/// Type of Resource File locations.
	/// </summary>
	public enum ResourceFileType
	{
		/// <summary>
		/// Resource is stored in an external file.
		/// </summary>
		External = 0,

		/// <summary>
		/// Resource is embedded in the assembly.
		/// </summary>
		Embedded = 1
	}

	/// <summary>
	/// Type of CommonComponents that can be specified.
	/// </summary>
	[Flags]
	public enum CommonComponentType
	{
		/// <summary>
		/// Package Application requires a Shared Assembly Component.
		/// </summary>
		SharedAssembly	= 0x0001,

		/// <summary>
		/// Package Application requires a COM Assembly Component.
		/// </summary>
		COM				= 0x0002,

		/// <summary>
		/// Package Application requires a Assembly Component.
		/// </summary>
		Assembly		= 0x0004,

		/// <summary>
		/// Indicates Application requires no Common Application Components.
		/// </summary>
		None			= 0
	}

	/// <summary>
	/// Target Common Component user groups to which a common component applies
	/// </summary>
	[Flags]
	public enum TargetCommonComponentUserGroup
	{
		/// <summary>
		/// Developer Common Components are installed only on machines running in Development Mode.
		/// </summary>
		Developer   = 0x0000,

		/// <summary>
		/// Tester Common Components are installed on Pre-Release machines.
		/// </summary>
		Tester      = 0x0001,

		/// <summary>
		/// User Common Components are installed on Release machines.
		/// </summary>
		User        = 0x0002
	}

	/// <summary>
	/// Indicates number of icon types.
	/// </summary>
	public enum IconType
	{
		/// <summary>
		/// 16x16 icon.
		/// </summary>
		Icon16 = 0,

		/// <summary>
		/// 32x32 icon.
		/// </summary>
		Icon32 = 1
	}

	/// <summary>
	/// Indicates how a menu item is merged.
	/// </summary>
	[Flags]
	public enum MenuItemMergeType
	{
		/// <summary>
		/// The values form a sequence: Replace (3) has the same bits as Add | Remove, so test with
		/// == rather than bitwise checks.
		/// </summary>
		Merge		= 0,
		Add			= 1,
		Remove		= 2,
		Replace		= 3,
        Undefined = 4
	}


	/// <summary>
	/// Indicates toolbar item types.
	/// </summary>
	public enum ToolbarItemType
	{
		/// <summary>
		/// Pushbutton is a simple control which does not retain its pressed state (i.e., it pops out when pressed).
		/// </summary>
		PushButton	= 0,
		Separator	= 1,

		/// <summary>
		/// ToggleButton is a simple control which retains its pressed state (i.e., it stays pressed when pressed)
		/// </summary>
		ToggleButton= 2,

		/// <summary>
		/// Allows to insert any control into the toolbar.
		/// </summary>
		Control		= 3
	}

	public enum MenuItemType
	{
		/// <summary>
		/// ItemGroup is 0 and so the default; Undefined is 4.
		/// </summary>
		ItemGroup = 0,
		ItemList = 1,
		Virtual  = 2,
		Separator= 3,
        Undefined = 4
	}

    public enum HelpTopicContextType
    {
        /// <summary>
        /// Undefined is 0, so an unset context type reads as Undefined.
        /// </summary>
        Undefined = 0,
        ToolWindow = 1,
        Dialog = 2
    }

    public enum DialogType
    {
        /// <summary>
        /// NewDocument is 0, the default value.
        /// </summary>
        NewDocument = 0,
        OpenDocument = 1
    }

}
#endregion
