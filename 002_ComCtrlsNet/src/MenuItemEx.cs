/*
 * Defines a menu command component that holds display state (text, image, shortcut, check,
 * visibility), action metadata and merge settings, and owns a child command collection, so items
 * form a tree. Every constructor funnels into InternalConstruct, and the template constructor
 * copies another item, optionally with its whole subtree. Most display setters raise
 * PropertyChanged only on a real change. Parent links set through SetParentCommand and
 * SetParentControl drive Path, FullID, IsMainMenuRoot and the computed Enabled value. PerformClick
 * raises Update before Click, and CompareTo plus two IComparer classes order items by merge order
 * or merge priority.
 */
using System;
using System.ComponentModel;
using System.Collections;
using System.Drawing;
using System.Windows.Forms;
using ComCtrlsNet.MenuCollections;

namespace ComCtrlsNet
{
    /// <summary>
    /// Handler shape for PopupStart and PopupEnd; it receives the item itself instead of a sender
    /// and EventArgs pair.
    /// </summary>
    public delegate void CommandHandler(MenuItemEx item);

	/// <summary>
	/// Hidden from the designer toolbox; the designer opens on Text and Click by default. Instances
	/// compare through CompareTo by MergeOrder, then Text.
	/// </summary>
	[ToolboxItem(false), 
	DefaultProperty("Text"), DefaultEvent("Click")]
	public class MenuItemEx : System.ComponentModel.Component, IComparable, IMenuItem
	{
    #region Events
    // Event for Click for standard .NET-Developers
    public event EventHandler Click;

    // Events for the menu management
    public event EventHandler Update;
    /// <summary>
    /// Raised through OnPopupStart; the template constructor copies its handlers, along with those
    /// of Click.
    /// </summary>
    public event CommandHandler PopupStart;
    /// <summary>
    /// Raised through OnPopupEnd; unlike PopupStart, the template constructor does not copy its
    /// handlers to a clone.
    /// </summary>
    public event CommandHandler PopupEnd;
    #endregion
    
    #region Operation
        /// <summary>
        /// Starts empty here and is reset to empty by InternalConstruct, so a new item never
        /// carries hint text until it is set.
        /// </summary>
        protected string _hintText = "";

        public MenuItemEx() 
        {
            // The parameterless form yields an item captioned "MenuItem" with no image (index -1)
            // and no shortcut.
            InternalConstruct("MenuItem", null, -1, Shortcut.None, null);
        }

        public MenuItemEx(string text) 
        {
            InternalConstruct(text, null, -1, Shortcut.None, null);
        }

        public MenuItemEx(string text, EventHandler clickHandler) 
        {
            InternalConstruct(text, null, -1, Shortcut.None, clickHandler);
        }

        public MenuItemEx(string text, Shortcut shortcut) 
        {
            InternalConstruct(text, null, -1, shortcut, null);
        }

        public MenuItemEx(string text, Shortcut shortcut, EventHandler clickHandler) 
        {
            InternalConstruct(text, null, -1, shortcut, clickHandler);
        }

        public MenuItemEx(string text, ImageList imageList, int imageIndex) 
        {
            InternalConstruct(text, imageList, imageIndex, Shortcut.None, null);
        }

        public MenuItemEx(string text, ImageList imageList, int imageIndex, Shortcut shortcut) 
        {
            InternalConstruct(text, imageList, imageIndex, shortcut, null);
        }

        public MenuItemEx(string text, ImageList imageList, int imageIndex, EventHandler clickHandler) 
        {
            InternalConstruct(text, imageList, imageIndex, Shortcut.None, clickHandler);
        }

        public MenuItemEx(string text, ImageList imageList, int imageIndex, Shortcut shortcut, EventHandler clickHandler) 
        {
            InternalConstruct(text, imageList, imageIndex, shortcut, clickHandler);
        }

        /// <summary>
        /// Shared initialiser for every public constructor. It assigns fields directly, so no
        /// PropertyChanged event fires during construction, and Description starts out equal to the
        /// caption text.
        /// </summary>
        protected void InternalConstruct(string text, ImageList imageList, int imageIndex, Shortcut shortcut, EventHandler clickHandler) 
        {
            // ImageIndex -1 together with a null ImageList means no image is attached.
            _text       = text;
            _imageList  = imageList;
            _imageIndex = imageIndex;
            _shortcut   = shortcut;
            _description = text;
            _hintText    = "";

            // Menü-Funktion hinzufügen
            if(clickHandler != null)
                this.Click += clickHandler;

            // New items start enabled, unchecked, visible, with no column break and no tag.
            _enabled    = true;
            _checked    = false;
            _radioCheck = false;
            _break      = false;
            _tag        = null;
            _visible    = true;
            _image      = null;

            // Object zur Sub-Item Verwaltung erstellen
            _menuItems = new MenuCommandCollection();
            // The child collection must know its owning command so it can link added items back to
            // this item.
            _menuItems.OwnerCommand = this;
            // The base ParentControl returns the still unset field here, so OwnerControl starts
            // null unless a subclass overrides ParentControl. SetParentControl updates it later.
            _menuItems.OwnerControl = this.ParentControl;
        }

        /// <summary>
        /// Create a new menu command based on a template-command.
        /// </summary>
        /// <param name="Template">The source-command</param>
        /// <param name="IncludeChildren">True, if child-items should be cloned else False</param>
        public MenuItemEx(MenuItemEx Template, bool IncludeChildren) :
            this(Template.Text, Template.ImageList, Template.ImageIndex, Template.Shortcut)
        {
            // The chained constructor has already copied text, image list, image index and
            // shortcut; everything else is copied here through the public setters.
            this.ID = Template.ID;
            this.PackageID = Template.PackageID;
            this.Description = Template.Description;

            // Inside the class the event is a delegate field, so its invocation list can be read
            // and each handler subscribed to the copy. Both items then share the same handler
            // instances.
            if (Template.Click != null)
                foreach (EventHandler handler in Template.Click.GetInvocationList())
                    this.Click += handler;

            // Only Click and PopupStart handlers are copied; Update, PopupEnd and PropertyChanged
            // subscribers stay on the template.
            if (Template.PopupStart != null)
                foreach (CommandHandler handler in Template.PopupStart.GetInvocationList())
                    this.PopupStart += handler;

            this.ActionAssembly = Template.ActionAssembly;
            this.ActionClass    = Template.ActionClass;
            this.ActionMember   = Template.ActionMember;
            this.ActionType     = Template.ActionType;
            this.ActionParameter= Template.ActionParameter;

            // The setters used here raise PropertyChanged, but the new item has no subscribers
            // yet, so nothing is observed.
            this.MergeType      = Template.MergeType;
            this.Enabled        = Template.Enabled;
            this.Visible        = Template.Visible;
            this.Break          = Template.Break;
            this.Tag            = Template.Tag;

            this.HintText       = Template.HintText;
            this.ItemType       = Template.ItemType;
            this.RadioCheck     = Template.RadioCheck;
            this.Checked        = Template.Checked;
            this.Image          = Template.Image;
            this.AutoGeneratedItem = Template.AutoGeneratedItem;
            this.IsContextDefault  = Template.IsContextDefault;

            // Copying through the setter normalises a never-set order. A template whose field is
            // still 0 gives a clone with MergeOrder 10997.
            this.MergeOrder     = Template.MergeOrder;
            // The priority is written to the field directly, so it keeps the template's value even
            // when that is the default Document.
            this._mergePriority = Template.MergePriority;

            // Keeps a reference back to the source so callers can find it through the Template
            // property.
            this._Template      = Template;

            // Each clone generation gets a number one higher than its source, and the source
            // counts how often it was copied. Example: cloning a clone of an original gives
            // DebugCloneNum 2, and the first clone's DebugClonesCount becomes 1.
            this.DebugCloneNum = Template.DebugCloneNum + 1;
            Template.DebugClonesCount++;

            // Children are copied depth-first through this same constructor, so every copied child
            // is a plain MenuItemEx even when the source child is a subclass.
            if (IncludeChildren)
                foreach (MenuItemEx subTemplate in Template.MenuItems)
                    this.MenuItems.Add(new MenuItemEx(subTemplate, true));

        }
        
        /// <summary>
        /// Convenience form that uses the default separator order 10998.
        /// </summary>
        public static MenuItemEx CreateSeparatorItem()
        {
            return CreateSeparatorItem(10998);
        }

        /// <summary>
        /// Builds an item captioned "-". A zero or negative order falls back to 10998 rather than
        /// the 10997 the MergeOrder setter would use; for example, CreateSeparatorItem(0) gets
        /// 10998.
        /// </summary>
        public static MenuItemEx CreateSeparatorItem(int MergeOrder)
        {
            MenuItemEx newItem = new MenuItemEx("-");
            newItem.MergeOrder = (MergeOrder>0 ? MergeOrder : 10998);
            return newItem;
        }
    #endregion

    #region Properties
        /// <summary>
        /// Joins IDs in Path and FullID, for example "File/Recent".
        /// </summary>
        public const string c_PathDelimiter = "/";
        public const string c_false = "False";
        public const string c_true = "True";

        /// <summary>
        /// Values are powers of two, but the enum has no Flags attribute, so ActionType holds a
        /// single kind.
        /// </summary>
        public enum ActionTypeValues
        {
            Class            = 0,
            ServiceProvider  = 1,
            BusinessClass    = 2,
            ToolWindow       = 4,    // use for (dockable) tool windows
            DocumentManagement  = 8, // group of main and child windows
            EditorWindow        = 16, // = MDIChild
            Dialog              = 32 // = Modal / Model-less
        }

        public enum MergeTypeValues
        {
            Add        = 0,
            MergeItems = 1,
            Remove     = 2,
            Replace    = 3
        }

        /// <summary>
        /// A Flags enum, so values can be combined. The Enabled getter compares for exact equality,
        /// so a combination such as Group with Virtual does not get the group rule.
        /// </summary>
        [FlagsAttribute()]
        public enum ItemTypeValues
        {
            None      = 0,
            Group     = 1,
            ItemList  = 2,
            Virtual   = 4
        }

        public enum MergePriorityValues
        {
            /// <summary>
            /// Visible for all documents
            /// </summary>
            Application = 0,
            /// <summary>
            /// Belongs to all document-windows of a native package
            /// </summary>
            IntegrationPackage = 1,
            /// <summary>
            /// Belongs to all documents within the same mdi-window
            /// </summary>
            DocumentManagement = 2,
            /// <summary>
            /// Visible only for one document
            /// </summary>
            Document = 4
        }

        protected bool _visible;
        protected bool _break;
        protected string _text;
        protected string _description;
        protected bool _enabled;
        protected int _imageIndex;
        protected MenuItemEx _parentCommand;
        protected object _parentControl;
        protected bool _checked;
        protected object _tag;
        protected string _ID;
        protected string _packageID;
        protected string _actionAssembly;
        protected string _actionClass;
        protected string _actionMember;
        protected ActionTypeValues _actionType;
        protected string _actionParameter = "";
        protected MergeTypeValues _mergeType;
        protected int _mergeOrder;
        protected bool _autoGenerated;
        protected bool _radioCheck;
        protected ItemTypeValues _itemType;
        protected System.Windows.Forms.Shortcut _shortcut;
        protected ImageList _imageList;
        protected Image _image;
        /// <summary>
        /// Items default to the narrowest scope, Document, unless a caller or template sets
        /// another.
        /// </summary>
        protected MergePriorityValues _mergePriority = MergePriorityValues.Document;
        protected MenuCommandCollection _parentCollection;
        /// <summary>
        /// Created once in InternalConstruct and never replaced, so MenuItems is never null after
        /// construction.
        /// </summary>
        protected MenuCommandCollection _menuItems;
        protected MenuItemEx _Template;
        protected int _debugCloneNumber;
        protected int _debugClonesCount;
        protected bool _isDefault;

        /// <summary>
        /// Smallest enum is the most important one
        /// </summary>
        public enum Property
        {
            Text,
            Enabled,
            ImageIndex,
            ImageList,
            Image,
            Shortcut,
            Checked,
            RadioCheck,
            Break,
            Infrequent,
            Visible,
            Description,
            CheckedExpression
        }

        /// <summary>
        /// Reports which property changed, so a listener can refresh only that aspect of the item.
        /// </summary>
        public delegate void PropChangeHandler(MenuItemEx item, Property prop);
        public event PropChangeHandler PropertyChanged;

        [DefaultValue("MenuItem"),
        Localizable(true)]
        public string Text
        {
            // Like the other display setters, it compares first and raises PropertyChanged only
            // when the value really changes; assigning the same text twice raises it once.
            set 
            {
                if (_text!=value)
                {
                    _text = value; 
                    this.OnPropertyChanged(Property.Text);
                }
            }
            get { return _text; }
        }

        [DefaultValue(true)]
        public bool Enabled
        {
            set 
            {
                if (_enabled!=value)
                {
                    _enabled = value; 
                    this.OnPropertyChanged(Property.Enabled);
                }
            }
            // The value is computed, not just stored: a Group or ItemList item reports disabled
            // when it is not the main menu root and its children contain no visible item, even if
            // the stored flag is true.
            get 
            { 
                if (this.ItemType == ItemTypeValues.Group || this.ItemType == ItemTypeValues.ItemList)
                    // Group- and ItemList-Items are automatically disabled if all sub items are invisible
                    if (!this.IsMainMenuRoot && !this.MenuItems.ContainsVisibleItems(true))
                        return false;
                return _enabled; 
            }
        }

        [DefaultValue(-1)]
        public int ImageIndex
        {
            set 
            {
                if (_imageIndex!=value)
                {
                    _imageIndex = value; 
                    this.OnPropertyChanged(Property.ImageIndex);
                }
            }
            get { return _imageIndex; }
        }

        [ DefaultValue(null) ]
        public ImageList ImageList 
        {
            set 
            {
                if (_imageList!=value)
                {
                    _imageList = value;
                    this.OnPropertyChanged(Property.ImageList);
                }
            }
            get { return _imageList; }
        }
        
        [ DefaultValue(null) ]
        public Image Image 
        {
            set 
            {
                if (_image!=value)
                {
                    _image = value;
                    this.OnPropertyChanged(Property.Image);
                }
            }
            get { return _image; }
        }

        [ DefaultValue(typeof(Shortcut), "None") ]
        public Shortcut Shortcut
        {
            set 
            {
                if (_shortcut!=value)
                {
                    _shortcut = value; 
                    this.OnPropertyChanged(Property.Shortcut);
                }
            }
            get { return _shortcut; }
        }
        [DefaultValue(false)]
        public bool Checked
        {
            set 
            {
                // Unlike the other display setters, this one raises no PropertyChanged, so
                // listeners are not told when the check state changes.
                _checked = value;
            }
            get { return _checked; }
        }

        [DefaultValue(false)]
        public bool RadioCheck
        {
            set 
            { 
                if (_radioCheck!=value)
                {
                    _radioCheck = value; 
                    this.OnPropertyChanged(Property.RadioCheck);
                }
            }
            get { return _radioCheck; }
        }

        [DefaultValue(false)]
        public bool Break
        {
            set 
            { 
               if (_break!=value)
                {
                    _break = value; 
                    this.OnPropertyChanged(Property.Break);
                }
            }
            get { return _break; }
        }

        [DefaultValue(true)]
        public bool Visible
        {
            set 
            {
                if (_visible!=value)
                {
                    _visible = value; 
                    this.OnPropertyChanged(Property.Visible);
                }
            }
            get { return _visible; }
        }

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
        public MenuCommandCollection MenuItems
        {
            // Read-only; the designer serialises the collection's content instead of replacing the
            // collection.
            get {return _menuItems;}
        }

        /// <summary>
        /// Determines wether the object contains child-objects.
        /// </summary>
        public bool IsParent
        {
            get { return (this.MenuItems.Count>0);}            
        }

        public bool IsMainMenuRoot
        {
            // True only for a top-level item whose parent control is a MainMenuEx; context-menu
            // roots and nested items give false.
            get { return (this.ParentCommand == null && this.ParentControl is MainMenuEx); }
        }

        /// <summary>
        /// Returns the parent-command-object.
        /// </summary>
        public virtual MenuItemEx ParentCommand
        {
            get {return _parentCommand;}
        }

        /// <summary>
        /// Sets the parent-Command-Object
        /// </summary>
        public virtual void SetParentCommand(MenuItemEx ParentCommandObj)
        {
            // Only the field is updated; the child collection keeps its OwnerCommand, which is
            // always this item.
            if (_parentCommand != ParentCommandObj)
                _parentCommand = ParentCommandObj;
        }

        /// <summary>
        /// Returns the associated Menu-Control.
        /// It could be a MainMenu or a ContextMenu control.
        /// </summary>
        public virtual object ParentControl
        {
            get {return _parentControl;}
        }

        /// <summary>
        /// Sets the associated Menu-Control of the Menu-Command.
        /// </summary>
        public virtual void SetParentControl(object ParentControlObj)
        {
            // A change is passed down to the child collection, so items added afterwards can learn
            // the control. Assigning the same control again does nothing.
            if (ParentControlObj != _parentControl)
            {
                _parentControl = ParentControlObj;
                this.MenuItems.OwnerControl = ParentControlObj;
            }
        }

        /// <summary>
        /// Returns the path of IDs of the parent menu-items
        /// between the root and the current menu-item.
        /// 
        /// To get the complete path of IDs use the FullID property.
        /// </summary>
        public string Path
        {
            // Built recursively from the root down. For items A > B > C, C.Path is "A/B" and
            // B.Path is "A", while a root item gives an empty string.
            get
            {
                if (this.ParentCommand == null)
                    return "";
                else
                {
                    // read path of IDs of parent items
                    string result = ParentCommand.Path;
                    // combine partial-path and real path-length delimiter (only if parts were found)
                    if (result != "")
                        result += MenuItemEx.c_PathDelimiter;
                    // combine combined path with ID of current item
                    return result + this.ParentCommand.ID;
                }
            }
        }

        /// <summary>
        /// Returns the full path of IDs of all parent menu-items 
        /// including the current menu-item.
        /// 
        /// To get only the path of IDs of parent items use the Path property.
        /// </summary>
        public string FullID
        {
            get
            {
                // Adds this item's own ID to Path. For items A > B > C, C.FullID is "A/B/C", and a
                // root item's FullID is just its ID.
                string result = this.Path;

                if (result != "")
                    result += MenuItemEx.c_PathDelimiter;

                return result + this.ID;
            }
        }

        [DefaultValue(""), 
        Localizable(true)
        ]
        public string Description
        {
            set {_description=value;}
            get {return _description;}
        }

        [DefaultValue(""), 
        Localizable(true)
        ]
        public string HintText
        {
            set {_hintText=value;}
            get {return _hintText;}
        }

        [DefaultValue(null)]
        public object Tag
        {
            set {_tag=value;}
            get {return _tag;}
        }

        /// <summary>
        /// Returns or sets the ID-String used to identify a menu item.
        /// The IDs of the parent items build the path-way to each menu-item.
        /// </summary>
        public string ID
        {
            set{_ID = value;}
            get{return _ID;}
        }

        /// <summary>
        /// Returns or sets the name of the package that defined this command.
        /// </summary>
        public string PackageID
        {
            set{_packageID=value;}
            get{return _packageID;}
        }

        /// <summary>
        /// Returns or sets the full path of the Assembly
        /// that holds the class, that contains the member, that implements the function.
        /// </summary>
        public string ActionAssembly
        {
            set{_actionAssembly=value;}
            get{return _actionAssembly;}
        }

        /// <summary>
        /// Returns or sets the full name of the class 
        /// that implements the function.
        /// </summary>
        public string ActionClass
        {
            set {_actionClass=value;}
            get {return _actionClass;}
        }

        /// <summary>
        /// Returns or sets the name of the member that is raised
        /// by the command to fire the function.
        /// </summary>
        public string ActionMember
        {
            set {_actionMember=value;}
            get {return _actionMember;}
        }

        /// <summary>
        /// Gets or sets a parameter that could be optionally used by the class 
        /// (e.g. to determine a special subsection of a object).
        /// 
        /// Actually only String parameters are supported.
        /// </summary>
        public string ActionParameter
        {
            // Null is stored as empty, and the getter also maps null to empty, so callers never
            // see null.
            set {_actionParameter=(value==null ? "" : value);}
            get {return (_actionParameter==null ? "" : _actionParameter);}
        }
        
        /// <summary>
        /// Returns or sets the type of command-type to differentiate
        /// between business-class, tool-window, documents in mdi, etc...
        /// </summary>
        [DefaultValue(ActionTypeValues.Class)]
        public ActionTypeValues ActionType
        {
            get {return _actionType;}
            set {_actionType=value;}
        }

        public MergeTypeValues MergeType
        {
            get {return _mergeType;}
            set {_mergeType=value;}
        }

        /// <summary>
        /// Returns or sets the integer-value that controls the order of items 
        /// within the same level in the main-menu.
        /// Values that are not positive are replaced by 10997.
        /// </summary>
        public int MergeOrder
        {
            get {return _mergeOrder;}
            // Zero and negative values are replaced by 10997, so MergeOrder is always positive
            // once set. Setting -5 stores 10997.
            set {_mergeOrder = (value>0 ? value : 10997);}
        }

        /// <summary>
        /// Returns or sets a value if this command is auto-generated.
        /// </summary>
        public bool AutoGeneratedItem
        {
            get {return _autoGenerated;}
            set {_autoGenerated = value;}
        }

        public ItemTypeValues ItemType
        {
            get { return _itemType; }
            set { _itemType = value; }
        }

        public MenuItemEx Template
        {
            get { return _Template; }
        }

        public MergePriorityValues MergePriority
        {
            get { return _mergePriority; }
            set { _mergePriority = value; }
        }

        public MenuCommandCollection ParentCollection
        {
            get { return _parentCollection; }
            set { _parentCollection = value; }
        }

        public int DebugCloneNum
        {
            get { return this._debugCloneNumber; }
            set { this._debugCloneNumber = value; }
        }

        public int DebugClonesCount
        {
            get { return this._debugClonesCount; }
            set { this._debugClonesCount = value; }
        }

        public bool IsContextDefault
        {
            get { return this._isDefault; }
            set { this._isDefault = value; }
        }

        /// <summary>
        /// Public and virtual, so subclasses or callers can raise change notifications for
        /// properties that do not raise them on their own.
        /// </summary>
        public virtual void OnPropertyChanged(Property prop)
        {
            if(PropertyChanged != null) 
                PropertyChanged(this,prop);
        }

    #endregion

    #region Methodes
        public virtual void PerformClick() 
        {
            // The computed Enabled applies here too, so a Group or ItemList item with no visible
            // children ignores PerformClick.
            if (this.Enabled)
            {
                // Update handlers run before Click handlers, so state they change is in place when
                // Click runs.
                OnUpdate(System.EventArgs.Empty);
                OnClick(System.EventArgs.Empty);
            }
        }

        /// <summary>
        /// Read by OnClick to wait before raising Click; it is reset to false after each raise.
        /// </summary>
        private bool _onClickHandling = false;

        public virtual void OnClick(EventArgs e) 
        {
            // While the flag is set, the loop keeps pumping Windows messages with
            // Application.DoEvents instead of raising Click at once.
            while (this._onClickHandling)
                Application.DoEvents();

            try
            {
                if (Click != null)
                    Click(this, e);
            }
            finally
            {
                // The reset sits in finally, so a handler that throws still leaves the flag false
                // for the next click.
                this._onClickHandling = false;
            }
        }

        public virtual void OnUpdate(EventArgs e)
        {
            if (Update != null)
                Update(this, e);
        }

        public virtual void OnPopupStart()
        {
            if (PopupStart != null)
                PopupStart(this);
        }

        public virtual void OnPopupEnd()
        {
            if (PopupEnd != null)
                PopupEnd(this);
        }

        /// <summary>
        /// The mouse hooks do nothing here; subclasses can override them.
        /// </summary>
        public virtual void OnMouseMove() 
        {
        }

        public virtual void OnMouseEnter() 
        {
        }

        public virtual void OnMouseLeave() 
        {
        }

        public override string ToString()
        {
            return this.ToString(0);
        }

        public virtual string ToString(int Indent)
        {
            return this.ToString(Indent, false);
        }

        /// <summary>
        /// Builds a one-line dump of this item's fields, indented by Indent spaces. With
        /// WithSubItems, each direct child adds one line at Indent + 1, and those child lines do
        /// not list deeper levels.
        /// </summary>
        public virtual string ToString(int Indent, bool WithSubItems)
        {
            string result = "";
            try 
            {
                string indentStr = "";
                // Example: Indent 2 gives two spaces before the runtime type name, so a subclass
                // appears under its own name.
                for (int i = 1; i<=Indent; i++)
                    indentStr += " ";
                result += indentStr + this.GetType().Name;
            
                result += $": Text=\"{this.Text}\"";
                result += $"; ID=\"{this.ID}\"";
                result += $"; Shortcut=\"{Shortcut.ToString()}\"";
                result += $"; ItemType=\"{this.ItemType}\"";
                result += $"; mergeOrder=\"{this.MergeOrder}\"";
                result += $"; mergeType=\"{this.MergeType}\"";
                result += $"; mergePriority=\"{MergePriority.ToString()}\"";
                result += $"; {(this.Checked ? "Checked" : "Unchecked")}";
                result += $"; {(this.Enabled ? "Enabled" : "Disabled")}";
                result += $"; {(this.Visible ? "Visible" : "Invisible")}";
                result += $"; Description=\"{this.Description}\"";
                result += $"; HintText=\"{this.HintText}\"";
                result += $"; PackageID=\"{this.PackageID}\"";
                result += $"; actionType=\"{this.ActionType}\"";
                result += $"; actionAsembly=\"{this.ActionAssembly}\"";
                result += $"; actionClass=\"{this.ActionClass}\"";
                result += $"; actionMember=\"{this.ActionMember}\"";
                result += $"; ParentCommandID=\"{(this.ParentCommand != null ? this.ParentCommand.ID : "<<null>>")}\"";
                result += $"; ParentControl=\"{(this.ParentControl != null ? this.ParentControl.GetType().Name : "<<null>>")}\"";
                result += $"; Auto-generated: {(this.AutoGeneratedItem ? "Yes" : "No")}";
                result += $"; CloneNum=\"{this.DebugCloneNum}\"";
                if (WithSubItems)
                    foreach (MenuItemEx childItem in this.MenuItems)
                        result += "\r\n" + childItem.ToString(Indent + 1);
            }
            catch (Exception)
            {
                // Any failure while building the text returns what was gathered so far, so the
                // method does not throw.
                return result;
            }

            return result;
        }

        /// <summary>
        /// Create a cloned copy of the current menu-command.
        /// The subitems will be recursively cloned too.
        /// </summary>
        /// <returns>Copy of the current menu-command</returns>
        public virtual MenuItemEx Clone()
        {
            // The copy comes from the virtual CloneMemberwise, and each child is copied by its own
            // virtual Clone, so subclass overrides decide the type at every level of the tree.
            MenuItemEx result = this.CloneMemberwise();
            foreach (MenuItemEx v in this.MenuItems)
                result.MenuItems.Add(v.Clone());
            return result;
        }

        /// <summary>
        /// Create a cloned copy of the current menu-command.
        /// The subitems will NOT be cloned.
        /// </summary>
        /// <returns>Copy of the current menu-command</returns>
        public virtual MenuItemEx CloneMemberwise()
        {
            // Template constructor with IncludeChildren false: handlers and settings are copied,
            // children are not.
            return new MenuItemEx(this, false);
        }

        /// <summary>
        /// This method tries to remove the current menu-command
        /// form the hierarchical structure by accessing the parent-objects.
        ///
        /// WARNING: This will result in exceptions because the Enumerator, that
        /// was used to fetch the current menu-command (because it could be itterated over),
        /// will shortly enountered the modified list...
        /// </summary>
        public virtual void Remove()
        {
            // The parent command's collection comes first. Only a top-level item is removed
            // through its control, and only when that control is a MainMenuEx or ContextMenuEx;
            // any other case leaves the item where it is.
            if (this.ParentCommand != null)
                this.ParentCommand.MenuItems.Remove(this);
            else if(this.ParentControl != null)
            {
                if (this.ParentControl is MainMenuEx)
                    ((MainMenuEx)this.ParentControl).MenuItems.Remove(this);
                else if (this.ParentControl is ContextMenuEx)
                    ((ContextMenuEx)this.ParentControl).MenuItems.Remove(this);
            }
        }

        #endregion

        #region IComparable-Implementation
        /// <summary>
        /// Orders items by ascending MergeOrder, then by Text. Example: orders 100 and 200 give -1;
        /// two items with order 100 named "Edit" and "File" give a negative result.
        /// </summary>
        public int CompareTo(object obj)
        {
            if (obj == this)
                return 0;

            MenuItemEx Target = obj as MenuItemEx;

            // A non-MenuItemEx argument, including null, counts as equal instead of throwing.
            if (Target == null)
                return 0;

            if (this.MergeOrder < Target.MergeOrder)
                return -1;

            if (this.MergeOrder > Target.MergeOrder)
                return 1;

            // This is culture-sensitive string comparison, not ordinal comparison.
            return this.Text.CompareTo(Target.Text);
        }
        #endregion
    }

    #region IComparable-Implementation
    /// <summary>
    /// Sorts by MergePriority, with higher enum values first unless inverse is set. Instances that
    /// are not MenuItemEx compare as equal.
    /// </summary>
    public class MenuItemComparerByMergePriority : IComparer
    {
        private bool _inverse;

        public MenuItemComparerByMergePriority(bool inverse)
        {
            _inverse = inverse;
        }

        public int Compare(object x, object y)
        {
            MenuItemEx XO1 = x as MenuItemEx;
            MenuItemEx XO2 = y as MenuItemEx;

            if (XO1 == null || XO2 == null)
                return 0;

            if (XO1 == XO2)
                return 0;

            int iMerge1 = (int)XO1.MergePriority;
            int iMerge2 = (int)XO2.MergePriority;

            // Example: Application (0) against Document (4) returns 1, so Application sorts after
            // Document. With inverse set it returns -1, and Application comes first.
            if (iMerge1 < iMerge2)
                return this.InverseConditioned(1);
            if (iMerge1 > iMerge2)
                return this.InverseConditioned(-1);
            return 0;
        }

        /// <summary>
        /// Flips the sign when the comparer was built with inverse true; zero stays zero.
        /// </summary>
        private int InverseConditioned(int Value)
        {
            return (this._inverse ? Value * -1 : Value);
        }
    }

    /// <summary>
    /// Sorts by ascending MergeOrder, or by descending order when inverse is true. Text is not
    /// used, so items with equal order compare as equal.
    /// </summary>
    public class MenuItemComparerByMergeOrder : IComparer
    {
        private bool _inverse;

        public MenuItemComparerByMergeOrder(bool inverse)
        {
            _inverse = inverse;
        }

        public int Compare(object x, object y)
        {
            MenuItemEx XO1 = x as MenuItemEx;
            MenuItemEx XO2 = y as MenuItemEx;

            if (XO1 == null || XO2 == null)
                return 0;

            // Example: orders 10 and 20 return -1 normally and 1 when inverted. Equal orders give
            // 0 either way, since 0 times -1 is still 0.
            if (XO1.MergeOrder < XO2.MergeOrder)
                return this.InverseConditioned(-1);
            if (XO1.MergeOrder == XO2.MergeOrder)
                return this.InverseConditioned(0);
            if (XO1.MergeOrder > XO2.MergeOrder)
                return this.InverseConditioned(1);
            return 0;
        }

        private int InverseConditioned(int Value)
        {
            return (this._inverse ? Value * -1 : Value);
        }
    }
    #endregion
}
