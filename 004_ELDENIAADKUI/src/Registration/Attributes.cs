/*
 * Defines the attribute names used on the registry XML elements as string constants, so code that
 * reads and code that writes the registry use the same spelling. Each constant's value is the
 * literal attribute name that appears in the XML.
 */
namespace ELDENIA.ADK.UI.Registration
{
    /// <summary>
    /// Constant definitions as CONSTANT_NAME = "attributeName" representing what ADK defines 
    /// as "Allowed attribute names" for XML elements listed in Registry.xml File algorithm
    /// </summary>
    public class Attributes
    {
        #region public constants (Registry attribute names)

        /// <summary>
        /// These are const fields, so their values are compiled into every assembly that uses them;
        /// changing a value means recompiling those assemblies. XML attribute names are
        /// case-sensitive, so each value must match the registry file exactly.
        /// </summary>
        public const string ACCESSIBILITY = "accessibility";
        public const string ACTION_CLASS = "actionClass";
        public const string ACTION_MEMBER = "actionMember";
        public const string ACTION_PARAMETER = "actionParameter";
        public const string ACTION_TYPE = "actionType";
        public const string ASSEMBLY = "assembly";
        public const string AUTO_SIZE = "autoSize";
        public const string CHECK_STATE = "checkState";
        /// <summary>
        /// The constant name and the value differ: the XML uses the short form "cs", not
        /// "checkSum".
        /// </summary>
        public const string CHECK_SUM = "cs";
        public const string CLASS = "class";
        public const string CONTEXT_ID = "contextID";
        public const string CUSTOM_EDITOR_ASSEMBLY = "customEditorAssembly";
        public const string CUSTOM_EDITOR_CLASS = "customEditorClass";
        public const string DATA_CLASS = "dataClass";
        public const string DEBUG = "debug";
		/// <summary>
		/// DEFAULT and SHARED are separate attribute names, and each value is written exactly as it
		/// appears in the XML.
		/// </summary>
		public const string DEFAULT = "default";
        public const string SHARED = "shared";
		public const string DEFAULT_LABEL = "defaultLabel";
		public const string DEFAULT_PATH = "defaultPath";
        public const string DESCRIPTION = "description";
        public const string DETAILS = "details";
        public const string DOCUMENT_CATEGORY = "documentCategory";
        public const string DOCUMENT_FORMAT = "documentFormat";
        public const string DRIVER_INDEX = "driverIndex";
        public const string ENABLE_STATE = "enableState";
        public const string FILE_EXTENSION = "fileExtension";
        public const string HELP_PATH = "helpPath";
        public const string ICON_ID = "iconID";
        public const string ID = "id";
        public const string IMPORT = "import";
        public const string INTEGRATION_PACKAGE = "integrationPackage";
        public const string ITEM_TYPE = "itemType";
        public const string NAME = "name";
        public const string MERGE_ORDER = "mergeOrder";
        public const string MERGE_TYPE = "mergeType";
        public const string MODE = "mode";
        public const string MODE_RESTRICTIONS = "modeRestrictions";
        /// <summary>
        /// The value is longer than the constant name: the XML attribute is
        /// "modeRestrictionsOfDefaultAssoc".
        /// </summary>
        public const string MODE_RESTRICTIONS_OF_DEFAULT = "modeRestrictionsOfDefaultAssoc";
        public const string ORDER = "order";
        public const string PATH = "path";
        public const string PREFIX = "prefix";
        public const string PRIORITY = "priority";
        public const string PROPERTY_WRAPPER_CLASS = "propertyWrapperClass";
        public const string PROPERTY_WRAPPER_ASSEMBLY = "propertyWrapperAssembly";
        public const string REFERENCE = "reference";
        public const string REGISTRATION_FLAG = "registrationFlag";
        public const string RELEASE_NOTES_PATH = "releaseNotesPath";
        public const string RESOURCE_ID = "resourceID";
        public const string REVISION = "revision";
        /// <summary>
        /// The name says service, but the XML attribute is "BusinessClass", which starts with a
        /// capital letter unlike most values here.
        /// </summary>
        public const string SERVICE_CLASS = "BusinessClass";
        /// <summary>
        /// Paired with SERVICE_CLASS; the XML attribute is "BusinessClassAssembly", also
        /// capitalised.
        /// </summary>
        public const string SERVICE_ASSEMBLY = "BusinessClassAssembly";
        public const string SHORTCUT = "shortcut";
        public const string SOURCE_PACKAGE_ID = "sourcePackageID";
        public const string STARTUP = "startup";
        public const string STATUSBAR_TEXT = "statusBarText";
        public const string TABLE = "table";
        public const string TAG = "tag";
        public const string TARGET_PACKAGE_ID = "targetPackageID";
        public const string TOOLTIP_EXPRESSION = "toolTipExpression";
        public const string TOPIC = "topic";
        public const string TRIGGERS = "triggers";
        public const string TYPE = "type";
        public const string VERSION = "version";
        public const string VIRTUAL = "virtual";
        public const string VISIBILITY_STATE = "visibilityState";
        public const string VISIBLE = "visible";
        public const string WIDTH = "width";

        #endregion
    }
}
