/*
 * Previews a mesh or bitmap taken from one of four sources (a file on disk, a thumbnail descriptor
 * string, an existing ResourceFile or a LibraryResource), lets the user pick units and resize it
 * proportionally, and imports it into the library when the dialog is accepted. Each constructor
 * stores only its source, and nothing loads until OnShown calls InitDialogData, which gets the
 * preview through GetPreviewInfo. Edits to the X, Y and Z boxes go through UpdateSize, which
 * recomputes the shared m_Scale factor. On OK, OnClosing imports the source under a progress label
 * and sets ResourceFile, after which the caller can read Scale.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Resources;
using System.Windows.Forms;
using ELDENIA.DataStore.Engine;
using ELDENIA.Arena3D.Design;
using ELDENIA.Arena.UI.Services.Visualization;
using ELDENIA.Arena.UI.Visualization.BusinessClasses;
using ELDENIA.ADK.UI;
using ELDENIA.ADK.UI.Services;
using System.Collections.Generic;
using System.Drawing.Drawing2D;
using ELDENIA.Arena.UI.Visualization.Utilities;

namespace ELDENIA.Arena.UI.Visualization.Dialogs
{
    /// <summary>
    /// This dialog should be used for inserting all static 3D objects and 2D.
    /// </summary>
    public partial class InsertStaticObjectDialog : Form
    {
        #region Fields

        /// <summary>
        /// Base name of the embedded resources used to get display names for UnitType values; if
        /// the ResourceManager cannot be built, the raw enum names are shown instead.
        /// </summary>
        private const string UNITS_RESOURCE_FILE = "ELDENIA.Arena.UI.Visualization.BusinessClasses.SceneUnitTypeEnumValues";

        /// <summary>
        /// Lower clamp for mesh sizes, and the value UpdateSize treats as "nothing entered".
        /// </summary>
        private const Double MINIMUM_SIZE = 0;
        private const Double MAXIMUM_SIZE = 1000000000;
        private const String OUT_OF_BOUNDS_MESSAGE =
            "The vector size value must be within <{0};{1}> interval for all X, Y, Z parameters";

        /// <summary>
        /// Maps the display text shown in comboUnits back to its UnitType. It stays empty when
        /// BaseUnits is Undefined, so SelectedUnit then yields Undefined.
        /// </summary>
        private Dictionary<String, UnitType> m_UnitsDict;
        /// <summary>
        /// Ratio of the size the user entered to the preview size, set by UpdateSize and multiplied
        /// into Scale.
        /// </summary>
        public Double m_Scale;
        /// <summary>
        /// Source resource passed to the constructor or resolved from the thumbnail descriptor, and
        /// later the imported result that is copied into ResourceFile.
        /// </summary>
        private ResourceFile m_ResourceFileTemporary;
        /// <summary>
        /// Set while UpdateSize writes to the numeric boxes, so their ValueChanged handlers do not
        /// call UpdateSize again.
        /// </summary>
        public Boolean m_SizeUpdatingFlag;
        /// <summary>
        /// Size of the object as reported by the preview, to which m_Scale is applied to fill all
        /// three boxes.
        /// </summary>
        private Vector m_size;

        private FileInfo m_file;
        private String m_thumbInfo;
        private LibraryResource m_libraryRes;
        #endregion

        /// <summary>
        /// Creates an instance of static object model with the file object holding the prefered name of the file.
        /// </summary>
        /// <param name="file"></param>
        /// <param name="baseUnits">Base units of the model geometry.</param>
        public InsertStaticObjectDialog(FileInfo file, ELDENIA.Arena3D.Design.UnitType baseUnits)
        {
            // Only the source is stored here; the preview is built in OnShown so the loading label
            // can appear first.
            InitializeComponent();
            this.BaseUnits = baseUnits;
            m_file = file;
        }

        /// <summary>
        /// Creates an instance of static object model with the specified information in the xmlThumbInfo.
        /// </summary>
        /// <param name="xmlThumbInfo"></param>
        /// <param name="baseUnits">Base units of the model geometry.</param>
        public InsertStaticObjectDialog(String xmlThumbInfo, ELDENIA.Arena3D.Design.UnitType baseUnits)
        {
            InitializeComponent();
            this.BaseUnits = baseUnits;
            m_thumbInfo = xmlThumbInfo;
        }

        /// <summary>
        /// Initializes instance of the static Model with the ResourceFile.
        /// </summary>
        /// <param name="resourceFile"></param>
        /// <param name="baseUnits">Base units of the model geometry.</param>
        public InsertStaticObjectDialog(ResourceFile resourceFile, ELDENIA.Arena3D.Design.UnitType baseUnits)
        {
            InitializeComponent();
            this.BaseUnits = baseUnits;
            m_ResourceFileTemporary = resourceFile;
        }

        /// <summary>
        /// Creates an instance of static object model with the specified LibraryResource.
        /// </summary>
        /// <param name="libResource"></param>
        /// <param name="baseUnits">Base units of the model geometry.</param>
        public InsertStaticObjectDialog(LibraryResource libResource, ELDENIA.Arena3D.Design.UnitType baseUnits)
        {
            InitializeComponent();
            this.BaseUnits = baseUnits;
            m_libraryRes = libResource;
        }

        /// <summary>
        /// Retrieves the ResourceFile containing selected static object settings.
        /// </summary>
        public ResourceFile ResourceFile { get; private set; }

        /// <summary>
        /// Original units of the geometric definition of the model.
        /// </summary>
        public UnitType BaseUnits { get; private set; }

        /// <summary>
        /// Builds the preview from whichever source is set. A thumbnail descriptor is first turned
        /// into a file, resource or library entry, and the sources are then checked in the order
        /// file, resource file, library resource. Returns null when none is set.
        /// </summary>
        private PreviewInfo GetPreviewInfo(SnapshotAction action = SnapshotAction.Size|SnapshotAction.Thumbnail|SnapshotAction.DefaultUnits)
        {
            PreviewInfo resInfo = null;
            var provder = GraphicResourceProvider.Instance;

            // The descriptor's Origin selects the lookup: "E" treats the id as a file path, "R"
            // fetches a ResourceFile from the open document, "S" fetches a SceneNodeState and
            // takes its mesh's resource file, and "L" expects "libraryPath|objectId".
            if (m_thumbInfo != null)
            {
                // Any failure while resolving the descriptor is ignored, so the method falls
                // through to whatever source is already set and may return null.
                try
                {
                    var thumbInfo = Thumbnails.GetThumbInfo(m_thumbInfo);
                    var origin = thumbInfo.Origin;
                    var resId = thumbInfo.FileId;
                    if (!String.IsNullOrEmpty(resId) && !String.IsNullOrEmpty(origin))
                    {
                        switch (origin)
                        {
                            case "E":
                                m_file = new FileInfo(resId);
                                break;
                            case "R":
                                var scenebc = (ELDENIA.ADK.UI.DataAccessPort)
                                               CDataAccessServiceProvider.Instance.DocumentPort;
                                var scenePath = scenebc.DocumentRoot;
                                m_ResourceFileTemporary = (ResourceFile)scenePath.GetObjectByID(resId);
                                break;
                            case "S":
                                var spbc = (ELDENIA.ADK.UI.DataAccessPort) CDataAccessServiceProvider.Instance.DocumentPort;
                                var sharedPath = spbc.DocumentRoot;
                                var ss = (SceneNodeState)sharedPath.GetObjectByID(resId);
                                m_ResourceFileTemporary = ss.Mesh.ResourceFile;
                                break;
                            case "L":
                                // Only the first two parts are used. A descriptor with no '|'
                                // leaves m_libraryRes unset.
                                var parts = resId.Split(new Char[] { '|' });
                                if (parts != null && parts.Length > 1)
                                {
                                    var libPath = LibraryDocument.LoadDocument(parts[0], false);
                                    m_libraryRes = libPath.GetObjectByID(parts[1]) as LibraryResource;
                                }
                                break;
                        }
                    }
                }
                catch
                {
                }
            }

            // A file path takes priority, so an "E" descriptor is previewed from the file set just
            // above.
            if (m_file != null)
            {
                resInfo = provder.GetPreviewInfo(m_file.FullName, CameraViewType.Front, PreviewImageSizeType.Medium, Vector.Empty, Vector.Empty, action);
            }
            else if (m_ResourceFileTemporary != null)
            {
                // DefaultUnits is cleared for resource files, so no default units are requested
                // from the provider for them.
                resInfo = provder.GetPreviewInfo(m_ResourceFileTemporary, CameraViewType.Front, PreviewImageSizeType.Medium, Vector.Empty, Vector.Empty, action & ~SnapshotAction.DefaultUnits);
            }
            else if (m_libraryRes != null)
            {
                // Library entries already carry their metadata, so the preview is filled directly
                // from the requested flags instead of going through the provider.
                resInfo = new PreviewInfo();
                resInfo.FileName = m_libraryRes.Name;
                resInfo.ResourceType = m_libraryRes.Type;
                if (action.HasFlag(SnapshotAction.Size))
                {
                    resInfo.Size = m_libraryRes.Size.Clone();
                }
                if (action.HasFlag(SnapshotAction.DefaultUnits))
                {
                    resInfo.Units = m_libraryRes.Units;
                }
                if (action.HasFlag(SnapshotAction.Thumbnail))
                {
                    resInfo.Thumbnail = Image.FromStream(m_libraryRes.Thumbnail);
                }
                if (action.HasFlag(SnapshotAction.FrameCount))
                {
                    resInfo.NumberOfFrames = m_libraryRes.NumberOfFrames;
                }
                if (action.HasFlag(SnapshotAction.PolygonCount))
                {
                    resInfo.PolygonCount = m_libraryRes.PolygonCount;
                }
                if (action.HasFlag(SnapshotAction.Dependecies))
                {
                    resInfo.Dependencies = EnumerableExtensions.Transform<ResourceDependency, String>(m_libraryRes.Dependencies.Cast<ResourceDependency>(), item => item.Name);
                }
            }

            return resInfo;
        }
        
        /// <summary>
        /// Locks the inputs, loads the preview, and then fills the name, units and size fields.
        /// Returns false with the inputs still locked when no preview or thumbnail could be
        /// produced.
        /// </summary>
        private Boolean InitDialogData()
        {
            comboUnits.Enabled = false;
            numericUpDownX.ReadOnly = true;
            numericUpDownY.ReadOnly = true;
            numericUpDownZ.ReadOnly = true;
            lblLoading.Visible = true;
            btOK.Enabled = false;
            btCancel.Enabled = false;

            // DoEvents lets the disabled controls and the loading label paint before the blocking
            // preview call runs.
            this.Cursor = Cursors.WaitCursor;
            Application.DoEvents();
            try
            {
                m_previewInfo = GetPreviewInfo(SnapshotAction.Size | SnapshotAction.Thumbnail |
                                            SnapshotAction.DefaultUnits);
            }
            finally
            {
                this.Cursor = Cursors.Default;
            }

            // An unfortunate hack... check if thumbnail failed to be generated.
            if (m_previewInfo == null || m_previewInfo.Thumbnail == null)
            {
                // Failed to load thumbnail.
                return false;
            }

            comboUnits.Enabled = true;
            numericUpDownX.ReadOnly = false;
            numericUpDownY.ReadOnly = false;
            numericUpDownZ.ReadOnly = false;
            lblLoading.Visible = false;
            btOK.Enabled = true;
            btCancel.Enabled = true;

            // ResourceFile stays null until OK succeeds, and Scale returns 1.0 until then.
            ResourceFile = null;
            m_Scale = 1.0;
            this.ActiveControl = btOK;

            m_UnitsDict = new Dictionary<String, UnitType>();
            ResourceManager rmgr = null;
            try
            {
                // Built inside a try so that a failure here leaves rmgr null and only the enum
                // names are used.
                rmgr = new ResourceManager(UNITS_RESOURCE_FILE, this.GetType().Assembly);
            }
            catch { }

            String unitName;
            // With undefined base units there is nothing to convert, so only one fixed, disabled
            // entry is shown and the dictionary stays empty.
            if (this.BaseUnits == UnitType.Undefined)
            {
                String unitEnumName = UnitType.Undefined.ToString();
                if (rmgr != null)
                {
                    try
                    {
                        unitName = rmgr.GetString(unitEnumName);
                    }
                    catch
                    {
                        unitName = unitEnumName;
                    }
                }
                else
                {
                    unitName = unitEnumName;
                }
                comboUnits.Items.Add(unitName);
                comboUnits.SelectedIndex = 0;
                comboUnits.Enabled = false;
                labelUnits.Enabled = false;
            }
            else
            {
                var values = System.Enum.GetValues(typeof (UnitType));
                foreach (UnitType unit in values)
                {
                    // Undefined is skipped, so it cannot be chosen when the base units are known.
                    if (unit == UnitType.Undefined) continue;

                    String unitEnumName = unit.ToString();
                    if (rmgr != null)
                    {
                        try
                        {
                            unitName = rmgr.GetString(unitEnumName);
                        }
                        catch
                        {
                            unitName = unitEnumName;
                        }
                    }
                    else
                    {
                        unitName = unitEnumName;
                    }
                    // Display names must be distinct, because Dictionary.Add throws on a duplicate
                    // key.
                    m_UnitsDict.Add(unitName, unit);
                    comboUnits.Items.Add(unitName);
                    if (unit == this.BaseUnits)
                    {
                        comboUnits.SelectedIndex = comboUnits.Items.Count - 1;
                    }
                }
            }

            txtName.Text = m_previewInfo.FileName;

            if (m_previewInfo.ResourceType == ResourceType.Mesh)
            {
                var units = m_previewInfo.Units;
                // Units reported by the preview override the base-unit selection. The match is a
                // substring test of the enum name against each display text, and the first item
                // that contains it wins.
                if (units != ELDENIA.Arena3D.Design.UnitType.Undefined)
                {
                    var unitTag = units.ToString();
                    foreach (var item in comboUnits.Items)
                    {
                        string itemName = item.ToString();
                        if (itemName.Contains(unitTag))
                        {
                            comboUnits.SelectedItem = item;
                            break;
                        }
                    }
                }

                // Negative extents are raised to zero before they reach the boxes, whose minimum
                // is not changed in the designer.
                var size = m_previewInfo.Size;
                size.X = Math.Max(MINIMUM_SIZE, size.X);
                size.Y = Math.Max(MINIMUM_SIZE, size.Y);
                size.Z = Math.Max(MINIMUM_SIZE, size.Z);

                m_size = size;

                numericUpDownX.Value = Convert.ToDecimal(m_size.X);
                numericUpDownY.Value = Convert.ToDecimal(m_size.Y);
                numericUpDownZ.Value = Convert.ToDecimal(m_size.Z);

                // Handlers are attached only after the initial values are set, so filling the
                // boxes does not run UpdateSize.
                numericUpDownX.ValueChanged += new EventHandler(numericUpDownX_ValueChanged);
                numericUpDownY.ValueChanged += new EventHandler(numericUpDownY_ValueChanged);
                numericUpDownZ.ValueChanged += new EventHandler(numericUpDownZ_ValueChanged);

                pictureBox.Image = m_previewInfo.Thumbnail;
            
            }
            else if (m_previewInfo.ResourceType == ResourceType.Bitmap)
            {
                // Bitmaps have only two dimensions, so the Z box is hidden and gets no handler,
                // and their size is not clamped.
                var thumbnail = m_previewInfo.Thumbnail;

                m_size = m_previewInfo.Size;
                numericUpDownX.Value = Convert.ToDecimal(m_size.X);
                numericUpDownY.Value = Convert.ToDecimal(m_size.Y);

                numericUpDownX.ValueChanged += new EventHandler(numericUpDownX_ValueChanged);
                numericUpDownY.ValueChanged += new EventHandler(numericUpDownY_ValueChanged);

                numericUpDownZ.Visible = false;
                labelZ.Visible = false;

                pictureBox.Image = thumbnail;
            }
            return true;
        }

        protected override void OnShown(EventArgs e)
        {
            base.OnShown(e);

            // Closing here ends the dialog without setting DialogResult to OK, so ResourceFile
            // stays null for the caller.
            if (!InitDialogData())
            {
                // We found out that thumbnail cannot be generated.
                this.Close();
            }
        }

        /// <summary>
        /// Final scale for the caller: m_Scale times the conversion rate from BaseUnits to the
        /// selected unit, with bitmaps multiplied by a further 10. For example, m_Scale 1.5 and a
        /// rate of 100 give 150 for a mesh and 1500 for a bitmap.
        /// </summary>
        public Double Scale
        {
            get
            {
                if (ResourceFile != null)
                {
                    Double scale = 1.0;
                    UnitType seledcedValue = this.SelectedUnit;
                    // No conversion is applied when the base units are undefined or the user kept
                    // the base units.
                    if (this.BaseUnits != UnitType.Undefined && this.BaseUnits != seledcedValue)
                    {
                        scale = GraphicResourceProvider.GetUnitConversionRate(this.BaseUnits, seledcedValue);
                    }

                    if (ResourceFile.Type == ResourceType.Bitmap)
                    {
                        return m_Scale*scale*10;
                    }
                    else
                    {
                        return m_Scale*scale;
                    }

                }
                else
                {
                    return 1.0;
                }
            }
        }

        UnitType SelectedUnit
        {
            get
            {
                // Looks up the combo's current text. Text not found in the dictionary, such as the
                // lone Undefined entry, gives Undefined.
                String value = comboUnits.Text;
                UnitType unit = UnitType.Undefined;

                if (m_UnitsDict.ContainsKey(value))
                {
                    unit = m_UnitsDict[value];
                }
                return unit;
            }
        }

        PreviewInfo m_previewInfo;

        /// <summary>
        /// On OK the import runs under a progress label. The file source is checked first, so a
        /// descriptor that resolved to a file is added by path, while "R", "S" and "L" descriptors
        /// are resolved again from m_thumbInfo. A ResourceFile passed to the constructor is kept as
        /// it is.
        /// </summary>
        protected override void OnClosing(CancelEventArgs e)
        {
            if (this.DialogResult == DialogResult.OK)
            {
                String message;
                if (ValidateData(out message))
                {
                    CProgress.ShowLabel(
                        p => 
                            {
                                String labelStr = "Importing image...";
                                p.Label = labelStr;

                                if (m_file != null)
                                {
                                    m_ResourceFileTemporary =
                                        GraphicResourceProvider.Instance.AddFileToLibrary(m_file.FullName);
                                }
                                else if (m_thumbInfo != null)
                                {
                                    m_ResourceFileTemporary =
                                        GraphicResourceProvider.Instance.GetResourceFileFromThumbInfo(m_thumbInfo);
                                }
                                else if (m_libraryRes != null)
                                {
                                    m_ResourceFileTemporary =
                                        GraphicResourceProvider.Instance.AddFileToLibrary(m_libraryRes);
                                }
                            } );

                    // Published only after the import finishes, which is what makes Scale stop
                    // returning 1.0.
                    this.ResourceFile = m_ResourceFileTemporary;
                }
                else
                {
                    CReports.ReportInfo(message);
                    this.DialogResult = DialogResult.Cancel;
                    e.Cancel = true;
                }
            }

            // The thumbnail is disposed on every close, so pictureBox.Image must not be used after
            // this point.
            if (pictureBox.Image != null)
            {
                pictureBox.Image.Dispose();
            }
        }

        Boolean ValidateData(out String error)
        {
            error = null;
            return true;
        }

        /// <summary>
        /// Recomputes m_Scale from the one nonzero argument divided by the matching preview extent,
        /// then writes m_size times m_Scale back into all boxes. For example, with a preview size
        /// of (2, 4, 1), typing 3 into X gives m_Scale 1.5 and fills (3, 6, 1.5).
        /// </summary>
        void UpdateSize(Double x, Double y, Double z)
        {
            // Each handler passes the edited value with two zeros, so this returns only when the
            // edited box was set to zero, leaving the other boxes as they were.
            if (x == MINIMUM_SIZE && y == MINIMUM_SIZE && z == MINIMUM_SIZE)
            {
                return;
            }
            m_SizeUpdatingFlag = true;
            try
            {
                var scale = new Vector(x, y, z);

                Double oldScale = m_Scale;
                if (x != 0)
                {
                    m_Scale = x/m_previewInfo.Size.X;
                }
                else if (y != 0)
                {
                    m_Scale = y/m_previewInfo.Size.Y;
                }
                else if (z != 0)
                {
                    m_Scale = z/m_previewInfo.Size.Z;
                }

                var newSize = (m_size*m_Scale);
                // NumericUpDown throws ArgumentOutOfRangeException when a value exceeds its
                // maximum of 1e9. The previous scale is then restored and written back, although
                // boxes set before the throw may already hold the new values at that moment.
                try
                {
                    numericUpDownX.Value = Convert.ToDecimal(newSize.X);
                    numericUpDownY.Value = Convert.ToDecimal(newSize.Y);
                    numericUpDownZ.Value = Convert.ToDecimal(newSize.Z);
                }
                catch (ArgumentOutOfRangeException)
                {
                    m_Scale = oldScale;
                    newSize = (m_size*m_Scale);
                    numericUpDownX.Value = Convert.ToDecimal(newSize.X);
                    numericUpDownY.Value = Convert.ToDecimal(newSize.Y);
                    numericUpDownZ.Value = Convert.ToDecimal(newSize.Z);
                }
            }
            catch (Exception ex)
            {
                CReports.ReportError(ex);
            }
            finally
            {
                m_SizeUpdatingFlag = false;
            }
        }

        private void numericUpDownX_ValueChanged(object sender, EventArgs e)
        {
            // Skipped while UpdateSize itself is writing the boxes; otherwise each write would
            // start another rescale.
            if (!m_SizeUpdatingFlag)
            UpdateSize((Double) numericUpDownX.Value, 0.0, 0.0);
        }

        private void numericUpDownY_ValueChanged(object sender, EventArgs e)
        {
            if (!m_SizeUpdatingFlag)
            UpdateSize(0.0, (Double) numericUpDownY.Value, 0.0);
        }

        private void numericUpDownZ_ValueChanged(object sender, EventArgs e)
        {
            if (!m_SizeUpdatingFlag)
            UpdateSize(0.0, 0.0, (Double) numericUpDownZ.Value);
        }

        private void btOK_Click(object sender, EventArgs e)
        {
            // Setting DialogResult closes the modal dialog, and OnClosing then performs the
            // import.
            this.DialogResult = DialogResult.OK;
        }
    }
}
