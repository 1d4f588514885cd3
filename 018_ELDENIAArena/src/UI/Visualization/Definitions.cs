/*
 * Defines the visualization UI's shared string constants. These cover property category labels,
 * default template and mesh IDs, and XML skeletons for default resource files and scene node
 * templates. They also cover tree node identifiers and help topic file names. Nothing here
 * executes: every member is a public const string, and any substitution into the templates is left
 * to the code that reads them.
 */
using System;
using System.Collections.Generic;

namespace ELDENIA.Arena.UI.Visualization
{
    /// <summary>
    /// The class holds no state, so it never needs an instance. C# copies const values into each
    /// referencing assembly at compile time, so a change here reaches other assemblies only after
    /// they are rebuilt.
    /// </summary>
    public class Definitions
    {
        #region Constants

        /// <summary>
        /// These equal the inner element names written by DTO_DATA_FORMATTER_NAME_TYPE, so renaming
        /// one without the other would make parsed output disagree with formatted output.
        /// </summary>
        public const string TAG_NAME = "name";
        public const string TAG_TYPE = "type";

        /// <summary>
        /// This is a composite format string in which argument 0 names both the opening and closing
        /// element. For example, string.Format(DTO_DATA_FORMATTER_NAME_TYPE, "Item", "Truck",
        /// "Entity") yields
        /// "&lt;Item&gt;&lt;name&gt;Truck&lt;/name&gt;&lt;type&gt;Entity&lt;/type&gt;&lt;/Item&gt;".
        /// The arguments are inserted verbatim.
        /// </summary>
        public const string DTO_DATA_FORMATTER_NAME_TYPE = "<{0}><name>{1}</name><type>{2}</type></{0}>";

        /// <summary>
        /// These category labels are plain text values. "Basic" and "Basic (all)", like "Layout"
        /// and "Layout (all)", are distinct strings and do not compare equal.
        /// </summary>
        public const string PROPERTY_CATEGORY_BASIC = "Basic";
        public const string PROPERTY_CATEGORY_BASIC_All = "Basic (all)";
        public const string PROPERTY_CATEGORY_MEASUREMENT = "Measurement";
        public const string PROPERTY_CATEGORY_BACK = "Background";
        public const string PROPERTY_CATEGORY_LIGHTS_BASIC = "Lights";
        public const string PROPERTY_CATEGORY_LIGHTS_ADVANCE = "Lights Advance";
        public const string PROPERTY_CATEGORY_LINE_PATTERN = "Line Pattern";
        public const string PROPERTY_CATEGORY_GRID = "Grid";
        public const string PROPERTY_CATEGORY_LAYOUT = "Layout";
        public const string PROPERTY_CATEGORY_LAYOUT_ALL = "Layout (all)";
        public const string PROPERTY_CATEGORY_COLORS = "Colors";
        public const string PROPERTY_CATEGORY_ADVANCE = "Advance";
        public const string PROPERTY_CATEGORY_ANIMATION = "Animation";
        public const string PROPERTY_CATEGORY_STYLE_CLASS = "Style Class";
        #endregion

        #region Constants (templates)

        /// <summary>
        /// Placeholder tokens use braces but are not numeric format items, so string.Format would
        /// throw FormatException on any template containing them. They must be filled by plain text
        /// replacement.
        /// </summary>
        public const string PLACEHOLDER_ID = "{ID}";

        /// <summary>
        /// All four ID_DEFAULT_*_TEMPLATE values, including the transporter one, begin with this
        /// prefix. A StartsWith test against it therefore matches each of them, so a new default ID
        /// has to keep the prefix to be recognized the same way.
        /// </summary>
        public const string DEFAULT_TEMPLATE_ID_PREFIX = "33_DEFAULT";

        public const string ID_DEFAULT_RESOURCE_TEMPLATE = "33_DEFAULT_RESOURCE";
        public const string ID_DEFAULT_ENTITY_TEMPLATE = "33_DEFAULT_ENTITY";
        public const string ID_DEFAULT_GLOBAL_TEMPLATE = "33_DEFAULT_GLOBAL";
        public const string ID_DEFAULT_TRANSPORTER_TEMPLATE = "33_DEFAULT_TRANSPORTER";

        public const string PLACEHOLDER_NAME = "{NAME}";

        /// <summary>
        /// These names fill the {NAME} token when the matching default templates are created. Each
        /// one starts with an underscore character.
        /// </summary>
        public const string NAME_DEFAULT_RESOURCE_TEMPLATE = "_Default Resource Style";
        public const string NAME_DEFAULT_ENTITY_TEMPLATE = "_Default Entity Style";
        public const string NAME_DEFAULT_GLOBAL_TEMPLATE = "_Default Global Variable Style";

        /// <summary>
        /// This token appears inside every Mesh element of the three scene node templates.
        /// Replacing only the first occurrence would leave later states pointing at the literal
        /// token.
        /// </summary>
        public const string PLACEHOLDER_RESFILE_ID = "{RESFILE_ID}";

        #endregion

        #region Constants (meshes)

        /// <summary>
        /// Every mesh ID shares the prefix "47_DEF_" and differs only in its last three letters.
        /// Any added ID must keep those letters unique so that lookups by ID stay unambiguous.
        /// </summary>
        public const string ID_DEFAULT_RESOURCE_MESH = "47_DEF_RES";
        public const string ID_DEFAULT_GLOBAL_MESH = "47_DEF_GLO";
        public const string ID_DEFAULT_ENTITY_MESH = "47_DEF_ENT";
        public const string ID_DEFAULT_STATION_MESH = "47_DEF_STA";
        public const string ID_DEFAULT_INTERSECTION_MESH = "47_DEF_INT";
        public const string ID_DEFAULT_MIDPOINT_MESH = "47_DEF_POI";
        public const string ID_DEFAULT_HOLDINGPOINT_MESH = "47_DEF_HPO";
        public const string ID_DEFAULT_CAMERA_MESH = "47_DEF_CAM";
        public const string ID_DEFAULT_LIGHT_MESH = "47_DEF_LIG";
        public const string ID_DEFAULT_3D_OBJECT_MESH = "47_DEF_S3D";
        public const string ID_DEFAULT_CONNECTOR_ARROW_MESH = "47_DEF_COA";
        public const string ID_DEFAULT_2D_OBJECT_BITMAP = "47_DEF_S2D";
        public const string ID_DEFAULT_COURIER_FONT = "47_DEF_COF";
        public const string ID_DEFAULT_SKY_NICE_DAY = "47_DEF_SND";
        public const string ID_DEFAULT_SKY_SUNSET = "47_DEF_SSS";

        #endregion

        #region Constants (templates)

        /// <summary>
        /// The XML declaration states utf-16, which matches the UTF-16 encoding of a .NET string.
        /// Only {ID} and {NAME} need filling here. The frame count is fixed at 1 and the type at
        /// Mesh.
        /// </summary>
        public const string XML_APPLICATION_RESOURCE_FILE_TEMPLATE = "<?xml version='1.0' encoding='utf-16'?>\r\n<ResourceFile>\r\n    <ID>{ID}</ID>\r\n    <IsApplicationResource>True</IsApplicationResource>\r\n    <Name>{NAME}</Name>\r\n    <NumberOfFrames>1</NumberOfFrames>\r\n    <Type>Mesh</Type>\r\n</ResourceFile>";
        /// <summary>
        /// The template defines four states, Idle, Busy, Inactive and Failed, with mesh indices 0
        /// through 3. Position and rotation are pipe-separated triples set to zero and scale is 1.
        /// All four meshes share the single {RESFILE_ID}, so one replacement points every state at
        /// the same resource file.
        /// </summary>
        public const string XML_DEFAULT_RESOURCE_TEMPLATE = "<?xml version='1.0' encoding='utf-16'?>\r\n<SceneNodeTemplate>\r\n  <ID>{ID}</ID>\r\n  <Name>{NAME}</Name>\r\n  <Type>Resource</Type>\r\n  <IsDefault>True</IsDefault>\r\n  <States>\r\n    <SceneNodeState>\r\n      <ID>49_RES_STATE_0</ID>\r\n      <Name>Idle</Name>\r\n      <Mesh>\r\n        <ID>20_RES_IDLE</ID>\r\n        <Index>0</Index>\r\n        <Position>0|0|0</Position>\r\n        <Rotation>0|0|0</Rotation>\r\n        <Scale>1</Scale>\r\n        <ResourceFile>{RESFILE_ID}</ResourceFile>\r\n      </Mesh>\r\n    </SceneNodeState>\r\n    <SceneNodeState>\r\n      <ID>49_RES_STATE_1</ID>\r\n      <Name>Busy</Name>\r\n      <Mesh>\r\n        <ID>20_RES_BUSY</ID>\r\n        <Index>1</Index>\r\n        <Position>0|0|0</Position>\r\n        <Rotation>0|0|0</Rotation>\r\n        <Scale>1</Scale>\r\n        <ResourceFile>{RESFILE_ID}</ResourceFile>\r\n      </Mesh>\r\n    </SceneNodeState>\r\n    <SceneNodeState>\r\n      <ID>49_RES_STATE_2</ID>\r\n      <Name>Inactive</Name>\r\n      <Mesh>\r\n        <ID>20_RES_INACTIVE</ID>\r\n        <Index>2</Index>\r\n        <Position>0|0|0</Position>\r\n        <Rotation>0|0|0</Rotation>\r\n        <Scale>1</Scale>\r\n        <ResourceFile>{RESFILE_ID}</ResourceFile>\r\n      </Mesh>\r\n    </SceneNodeState>\r\n    <SceneNodeState>\r\n      <ID>49_RES_STATE_3</ID>\r\n      <Name>Failed</Name>\r\n      <Mesh>\r\n        <ID>20_RES_FAILED</ID>\r\n        <Index>3</Index>\r\n        <Position>0|0|0</Position>\r\n        <Rotation>0|0|0</Rotation>\r\n        <Scale>1</Scale>\r\n        <ResourceFile>{RESFILE_ID}</ResourceFile>\r\n      </Mesh>\r\n    </SceneNodeState>\r\n  </States>\r\n</SceneNodeTemplate>";
        /// <summary>
        /// Unlike the resource template, this has a single state named Image at index 0. It carries
        /// the same {ID}, {NAME} and {RESFILE_ID} tokens, so the same replacement routine can fill
        /// it.
        /// </summary>
        public const string XML_DEFAULT_ENTITY_TEMPLATE = "<?xml version='1.0' encoding='utf-16'?>\r\n<SceneNodeTemplate>\r\n  <ID>{ID}</ID>\r\n  <Name>{NAME}</Name>\r\n  <Type>Entity</Type>\r\n  <IsDefault>True</IsDefault>\r\n  <States>\r\n    <SceneNodeState>\r\n      <ID>49_ENT_STATE_0</ID>\r\n      <Name>Image</Name>\r\n      <Mesh>\r\n        <ID>20_ENT_TRA</ID>\r\n        <Index>0</Index>\r\n        <Position>0|0|0</Position>\r\n        <Rotation>0|0|0</Rotation>\r\n        <Scale>1</Scale>\r\n        <ResourceFile>{RESFILE_ID}</ResourceFile>\r\n      </Mesh>\r\n    </SceneNodeState>\r\n  </States>\r\n</SceneNodeTemplate>";
        /// <summary>
        /// This template also has a single state, named Default, at index 0. Its Type element reads
        /// GlobalVariable, the same text as TI_GLOBAL.
        /// </summary>
        public const string XML_DEFAULT_GLOBAL_TEMPLATE = "<?xml version='1.0' encoding='utf-16'?>\r\n<SceneNodeTemplate>\r\n  <ID>{ID}</ID>\r\n  <Name>{NAME}</Name>\r\n  <Type>GlobalVariable</Type>\r\n  <IsDefault>True</IsDefault>\r\n  <States>\r\n    <SceneNodeState>\r\n      <ID>49_GVAR_STATE_0</ID>\r\n      <Name>Default</Name>\r\n      <Mesh>\r\n        <ID>20_GLO_1</ID>\r\n        <Index>0</Index>\r\n        <Position>0|0|0</Position>\r\n        <Rotation>0|0|0</Rotation>\r\n        <Scale>1</Scale>\r\n        <ResourceFile>{RESFILE_ID}</ResourceFile>\r\n      </Mesh>\r\n    </SceneNodeState>\r\n  </States>\r\n</SceneNodeTemplate>";

        #endregion

        #region Constants (treenode ids)

        /// <summary>
        /// TI_ENTITY, TI_GLOBAL and TI_RESOURCE have the same text as the Type element values in
        /// the three scene node templates above. Editing one side alone would make the two
        /// spellings diverge.
        /// </summary>
        public const string TI_ENTITY = "Entity";
        public const string TI_GLOBAL = "GlobalVariable";
        public const string TI_RESOURCE = "Resource";
        public const string TI_QUEUE = "Queue";
        public const string TI_STATION = "Station";
        public const string TI_STORAGE = "Storage";
        public const string TI_CONNECTOR = "Path";
        /// <summary>
        /// These two values begin with a digit, unlike the other tree node IDs. Any rule that
        /// requires identifiers to start with a letter would reject them.
        /// </summary>
        public const string TI_3D_STATIC = "3dImage";
        public const string TI_2D_STATIC = "2dImage";
        public const string TI_LIGHT = "Light";
        public const string TI_CAMERACONTROL = "SceneCameraControl";
        public const string TI_ENTITY_PICTURE_IMAGE = "EntityPictureImage";
        public const string TI_GLOBAL_VARIABLE_TRIGGER = "GlobalVariableTrigger";
        /// <summary>
        /// The first four values correspond to the four state names in the default resource
        /// template. ResourceUserDefined has no matching state in that template.
        /// </summary>
        public const string TI_RESOURCE_IDLE = "ResourceIdle";
        public const string TI_RESOURCE_BUSY = "ResourceBusy";
        public const string TI_RESOURCE_INACTIVE = "ResourceInactive";
        public const string TI_RESOURCE_FAILED = "ResourceFailed";
        public const string TI_RESOURCE_USER_DEFINED = "ResourceUserDefined";

        #endregion

        #region Help Topics

        /// <summary>
        /// These are bare .htm file names with no folder or anchor. A caller has to combine each
        /// one with the help location to open the page.
        /// </summary>
        public const string HELP_TOPIC_THUMBNAILS               = "Thumbnails.htm";
        public const string HELP_TOPIC_VIEWS_CONFIG_EDITOR      = "Views_Config_Window_Overview.htm";
        public const string HELP_TOPIC_SCENE_EDITOR             = "Scene_Window_Overview.htm";
        public const string HELP_TOPIC_STYLE_CLASS_EDITOR       = "Style_Class_Window_Overview.htm";
        public const string HELP_TOPIC_VIEWS_CONFIG_CONTROLS    = "Views_Config_Controls.htm";
        public const string HELP_TOPIC_SCENE_ENTITY             = "Entity_Picture.htm";
        public const string HELP_TOPIC_SCENE_GLOBAL_VARIABLE    = "Global_Variable.htm";
        public const string HELP_TOPIC_SCENE_QUEUE              = "Queue.htm";
        public const string HELP_TOPIC_SCENE_RESOURCE           = "Resource.htm";
        public const string HELP_TOPIC_SCENE_2D_IMAGE           = "2D_Image.htm";
        public const string HELP_TOPIC_SCENE_3D_IMAGE           = "3D_Image.htm";
        public const string HELP_TOPIC_SCENE_ROUTE              = "Path.htm";
        public const string HELP_TOPIC_SCENE_STATION            = "Station.htm";
        public const string HELP_TOPIC_SCENE_STORAGE            = "Storage.htm";
        public const string HELP_TOPIC_SCENE_LIGHT              = "Lights.htm";
        public const string HELP_TOPIC_SCENE_VIEW               = "Views.htm";
        public const string HELP_TOPIC_SCENE_SAVE_VIEW          = "Creating_Views.htm";

        #endregion
    }
}
