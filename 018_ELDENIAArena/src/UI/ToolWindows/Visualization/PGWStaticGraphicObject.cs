/*
 * Wraps a StaticGraphicsObject for the property grid as either a 2D bitmap or a 3D mesh, and hides
 * the properties that do not fit its resource type. Size edits are turned into scale changes.
 * Gizmo resizes and file assignments are recorded as undoable actions through History.DoAction.
 * Each redo/undo closure finds the wrapper again from an ActionHistoryPath built from the object's
 * index in its owning scene. The File setter reacts to sentinel strings that open a file or
 * library browser, checks file extensions, and shows an insert dialog to get a scale. It then
 * calls ActionFileSet under a progress label.
 */
using System;
using System.Linq;
using System.IO;
using System.ComponentModel;
using System.Windows.Forms.Design;
using ELDENIA.ADK.UI;
using ELDENIA.ADK.UI.Registration;
using ELDENIA.ADK.UI.BusinessClasses;
using ELDENIA.ADK.UI.ToolWindows;
using ELDENIA.Arena3D.Design;
using ELDENIA.Arena.Logic;
using ELDENIA.Arena.UI.Dialogs.Visualization;
using ELDENIA.Arena.UI.Services.Visualization;
using ELDENIA.Arena.UI.Visualization;
using ELDENIA.Arena.UI.Visualization.Dialogs;
using EngineLibrary;

namespace ELDENIA.Arena.UI.ToolWindows.Visualization
{
    [PropertyWrapperClass("ELDENIA.Arena3D.Design.StaticGraphicsObject")]
    [PGWResourceFile("ELDENIA.Arena.UI.Visualization.DataProperties.PGWStaticGraphicObject")]
    public class PGWStaticGraphicObject : PGWEditorBase
    {
        /// <summary>
        /// Bitmap pixels per base unit: a 200×100 pixel image measures 20×10 base units at scale 1.
        /// </summary>
        public const double PIXELS_PER_BASE_UNIT_RATE = 10.0;
        public const string PROPERTY_SIZE_2D = "Size2D";
        public const string PROPERTY_FILE = "File";
        public const string PROPERTY_2DFILE = "TwoDFile";
        public const string PROPERTY_3DFILE = "ThreeDFile";

        #region Constructors

        /// <summary>
        /// Any type other than Bitmap counts as 3D here, so TwoDFile and Size2D are shown only for
        /// bitmaps, and ThreeDFile and Size for everything else.
        /// </summary>
        public PGWStaticGraphicObject(BCStaticGraphicsObject bcObj, bool readOnly) : base(bcObj, readOnly)
        {
            var is2D = (Data.Type == ResourceType.Bitmap);
            PropertyDescriptors[PROPERTY_2DFILE].HideFlag = !is2D;
            PropertyDescriptors[PROPERTY_3DFILE].HideFlag = is2D;
            PropertyDescriptors[PROPERTY_SIZE_2D].HideFlag = !is2D;
            PropertyDescriptors[PROPERTY_SIZE].HideFlag = is2D;
        }
        #endregion

        #region Properties

        #region IPropertyWrapper Members

        [Browsable(false)]
        public override string HelpTopic
        {
            get
            {
                // Every type except Bitmap gets the 3D help page.
                return (Data.Type != ResourceType.Bitmap ? "3D_Image.htm" : "2D_Image.htm");
            }
        }
        #endregion

		[Browsable(false)]
		public StaticGraphicsObject Data
        {
            get { return (StaticGraphicsObject)m_BCBaseObject.UnderlyingData; }
        }

        #endregion

        #region IBCHasActionPath Members

        /// <summary>
        /// Scans the owning scene's StaticGraphicObjects for an entry with this object's ID and
        /// builds the path from its position. It returns null if no entry matches. The cast
        /// requires the owner to be a Scene.
        /// </summary>
        public override ActionHistoryPath GetRootPath()
        {
            Scene scene = (Scene)Data.Owner;
            StaticGraphicsObject sgo;
            string dataId = Data.ID;
            for (int j = 0; j < scene.StaticGraphicObjects.Count; j++)
            {
                sgo = scene.StaticGraphicObjects[j];
                if (dataId == sgo.ID)
                {
                    return GetRootPath(j);
                }
            }
            return null;
        }

        /// <summary>
        /// Builds a two-node path: a "StaticGraphicsObject" node followed by the index as text, so
        /// index 2 gives "StaticGraphicsObject" then "2". The action closures store this path
        /// instead of a wrapper reference and resolve it each time they run.
        /// </summary>
        public static ActionHistoryPath GetRootPath(int collectionIndex)
        {
            ActionHistoryPath s = new ActionHistoryPath("StaticGraphicsObject");
            s.SetNext(new ActionHistoryPath(collectionIndex.ToString()));
            return s;
        }
        #endregion

        #region IBCHasNameValidator Members

		protected override string GetUniqueName(string baseName, int index)
		{
			Scene scene = (Scene)Data.Owner;
			return GetUniqueName(scene, Data, baseName, index);
		}

        /// <summary>
        /// Tries baseName first, then "baseName 1", "baseName 2", and so on, recursing until the
        /// scene reports the name unique. For example, if "Image" and "Image 1" are taken, a start
        /// index of 0 returns "Image 2". Each taken name adds one level of recursion.
        /// </summary>
        private static string GetUniqueName(Scene scene, StaticGraphicsObject staticGraphics, string baseName, int index)
        {
            // An index of 0 or below yields the bare base name with no number.
            string newName = (index > 0 ? string.Format("{0} {1}", baseName, index) : baseName);

            if (!scene.IsStaticGraphicsObjectNameUnique(staticGraphics, newName))
            {
                index++;
                return GetUniqueName(scene, staticGraphics, baseName, index);
            }
            
            return newName;
        }

        /// <summary>
        /// Passes null for the object, for callers that have no existing object to check the name
        /// against.
        /// </summary>
        public static string GetUniqueName(Scene scene, string baseName, int index)
        {
            return GetUniqueName(scene, null, baseName, index);
        }
        #endregion

        #region ResourceSize 2D & 3D

        /// <summary>
        /// Returns null unless the type is Mesh and the element really is a Mesh. The Size getter
        /// and setter treat null as "no mesh size".
        /// </summary>
        protected override MeshSizeInfo GetMeshSizeInfo()
        {
            MeshSizeInfo msi = null;
            if (Data.Type == ResourceType.Mesh && Data.Element is ELDENIA.Arena3D.Design.Mesh)
            {
                Mesh m = Data.Element as Mesh;
                if (m != null)
                {
                    msi = new MeshSizeInfo(m.ResourceFile, Scale, Rotation);
                }
            }
            return msi;
        }

        /// <summary>
        /// Measures the bitmap in pixels and returns scale × pixels / 10 on each axis. For example,
        /// 200×100 pixels at scale 2 gives (40, 20). Application resources are measured from the
        /// application's Static2D image rather than the element's own stream. Any failure to load
        /// or decode the image is swallowed, and Vector2D.Empty is returned.
        /// </summary>
        protected Vector2D GetTextureSize(double scale)
        {
            Vector2D textureSize = Vector2D.Empty;
            if (Data.Type == ResourceType.Bitmap && Data.Element is ELDENIA.Arena3D.Design.Bitmap)
            {
                Bitmap bitmap = Data.Element as Bitmap;
                if (bitmap != null)
                {
                    Stream stream;
                    if (bitmap.ResourceFile.IsApplicationResource)
                    {
                        stream = GraphicResourceProvider.Instance.GetApplicationResource(ApplicationGraphicResourceType.Static2D).StreamData;
                    }
                    else stream = bitmap.ResourceFile.ResourceStream;

                    try
                    {
                        System.Drawing.Bitmap b = new System.Drawing.Bitmap(stream);
                        textureSize.X = scale * b.Width / PIXELS_PER_BASE_UNIT_RATE;
                        textureSize.Y = scale * b.Height / PIXELS_PER_BASE_UNIT_RATE;
                        b.Dispose();
                    }
                    catch { } 
                }
            }
            return textureSize;
        }

        /// <summary>
        /// Handles a drag of size-gizmo handle elemId (0 to 3) on a bitmap object. It computes a
        /// uniform new scale and a shifted center, and records both as one undoable action. The
        /// handle position is read by its absolute coordinates, measured against half of the
        /// unscaled bitmap size.
        /// </summary>
        public bool ActionResize(int elemId, EDT_GO_TYPE elemType, Vector position)
        {
            // Ids above 3 and gizmo types other than size are rejected. A negative id passes this
            // check and goes through the switch below without any sign change.
            if (elemId > 3 || elemType != EDT_GO_TYPE.ednEDITGIZMO_SIZE) return false;
            if (!(Data.Element is Bitmap)) return false;

            Bitmap res = (Bitmap)Data.Element;
            StaticGraphicsObject sg = (StaticGraphicsObject)res.Owner;

            Stream stream;
            if (res.ResourceFile.IsApplicationResource)
            {
                stream = GraphicResourceProvider.Instance.GetApplicationResource(ApplicationGraphicResourceType.Static2D).StreamData;
            }
            else stream = res.ResourceFile.ResourceStream;
            System.Drawing.Bitmap bitmap = new System.Drawing.Bitmap(stream);
            // Unscaled size in base units, for example 20×10 for a 200×100 pixel bitmap.
            double width0 = bitmap.Width / PIXELS_PER_BASE_UNIT_RATE;
            double height0 = bitmap.Height / PIXELS_PER_BASE_UNIT_RATE;
            bitmap.Dispose();

            // How far the handle lies beyond half of the unscaled size on each axis.
            double width = Math.Abs(position.X) - width0 / 2;
            double height = Math.Abs(position.Y) - height0 / 2;

            Vector oldPosition = sg.Position.Clone();
            double oldScale = sg.Scale;
            double newScale;
            
            // The axis with the larger overshoot drives the scale, and the other change follows
            // from the aspect ratio. Example with a 20×10 bitmap at scale 1 and position (15, 5):
            // width = 5 and height = 0, so the width branch runs. That gives widthActual 25,
            // newScale 1.25, heightActual 12.5, and the offsets (5, 2.5).
            if (Math.Abs(width) < Math.Abs(height))
            {
                // Actual height is the handle's distance plus half the unscaled height. The width
                // change is taken from the width this height implies at the image's aspect ratio.
                double heightActual = Math.Abs(position.Y) + height0 / 2;
                newScale = sg.Scale * (heightActual / height0);
                double widthActual = heightActual * (width0 / height0);

                width = Math.Abs(width0 - widthActual);
                height = Math.Abs(height);
            }
            else
            {
                double widthActual = Math.Abs(position.X) + width0 / 2;
                newScale = sg.Scale * (widthActual / width0);
                double heightActual = widthActual * (height0 / width0);

                width = Math.Abs(width);
                height = Math.Abs(height0 - heightActual);
            }

            // Signs per handle: 0 gives (−,−), 1 gives (+,−), 2 gives (+,+), 3 gives (−,+).
            switch (elemId)
            {
                case 0:
                    width *= ((-1));
                    height *= ((-1));
                    break;
                case 1:
                    width *= 1;
                    height *= ((-1));
                    break;
                case 2:
                    width *= 1;
                    height *= 1;
                    break;
                case 3:
                    width *= ((-1));
                    height *= 1;
                    break;
            }
            // When the object shrinks, both offsets are negated, so the center moves the opposite
            // way.
            if (oldScale > newScale)
            {
                width *= ((-1));
                height *= ((-1));
            }

            // The center moves by half of the signed offsets times the scale from before the
            // change. In the example above, with handle 2, the position shifts by (2.5, 1.25, 0).
            Vector newPosition = oldPosition + new Vector(width / 2, height / 2, 0) * sg.Scale;

			// The path is captured once for both closures. Redo applies newScale and newPosition,
			// and undo restores the cloned old position and the old scale. Each closure returns
			// false if the wrapper can no longer be found, and raises a Scale change otherwise.
			ActionHistoryPath path = GetRootPath();
            History.DoAction(
                delegate(ActionState s)
                {
                    PGWStaticGraphicObject bc = (PGWStaticGraphicObject) GetContextByRootPath(path);
                    if (bc != null)
                    {
                        StaticGraphicsObject sgo = bc.Data;
                        sgo.Scale = newScale;
                        sgo.Position = newPosition;
                        bc.OnPropertyChanged(new PropertyChangedArgs(PROPERTY_SCALE));
                        return true;
                    }
                    else
                        return false;
                },
                delegate(ActionState s)
                {
                    PGWStaticGraphicObject bc = (PGWStaticGraphicObject) GetContextByRootPath(path);
                    if (bc != null)
                    {
                        StaticGraphicsObject sgo = bc.Data;
                        sgo.Scale = oldScale;
                        sgo.Position = oldPosition;
                        bc.OnPropertyChanged(new PropertyChangedArgs(PROPERTY_SCALE));
                        return true;
                    }
                    else
                        return false;
                }
            );

            // Always returns false, even after the action has been recorded.
            return false;
        }
        #endregion

        #region File

        #region Data

        [Category("Basic")]
        public ResourceType Type
        {
            get { return Data.Type; }
        }

        /// <summary>
        /// Only meshes have a Size here: the image size at the current scale, rotation and
        /// animation frame, multiplied by the display conversion rate. For bitmaps the getter
        /// returns Vector.Empty and the setter does nothing.
        /// </summary>
        [Category("Layout")]
        public Vector Size
        {
            get 
            {
                MeshSizeInfo msi = GetMeshSizeInfo();
                if (msi != null)
                {
                    return (GraphicResourceProvider.DisplayUnitConversionRate * GraphicResourceProvider.Instance.GetImageSizeByScale(msi.ResourceFile, msi.Scale, msi.Rotation, msi.AnimationFrame));
                }
                return Vector.Empty;
            }
            set
            {
                MeshSizeInfo msi = GetMeshSizeInfo();
                if (msi != null)
                {
                    // Derives the requested size from the current Size and the edited value, then
                    // removes the display conversion before asking the resource provider for the
                    // matching scale.
                    Vector size = (Size.GetChangeVector(value) / GraphicResourceProvider.DisplayUnitConversionRate);
                    double scale = GraphicResourceProvider.Instance.GetImageScaleBySize(msi.ResourceFile, size, msi.Rotation, msi.AnimationFrame);
                    Scale = scale;
                }
            }
        }

        /// <summary>
        /// The 2D size is the texture size at the current Scale, in display units. The setter turns
        /// an edit into a factor that multiplies Scale.
        /// </summary>
        [Category("Layout")]
        public Vector2D Size2D
        {
            get
            {
                Vector2D size = GetTextureSize(Scale);
                return (GraphicResourceProvider.DisplayUnitConversionRate * size);
            }
            set 
            {
                Vector2D oldSize = GetTextureSize(Scale);
                Vector2D size = oldSize.GetChangeVector((value / GraphicResourceProvider.DisplayUnitConversionRate));
                // X decides the factor when it is nonzero; otherwise Y does. If both are zero,
                // Scale is left as it was. For example, a resulting X of 30 against an old X of 20
                // multiplies Scale by 1.5.
                double scale = 1;
                if (size.X != 0)
                {
                    scale = size.X / oldSize.X;
                }
                else if (size.Y != 0)
                {
                    scale = size.Y / oldSize.Y;
                }
                Scale *= scale;
            }
        }

        /// <summary>
        /// The getter returns the name of the element's resource file for Bitmap or Mesh types, and
        /// null otherwise. The setter treats two sentinel strings as requests to browse, and any
        /// other value as a library resource name.
        /// </summary>
        [Browsable(false)]
        public string File
        {
            get 
            {
                if (Data.Element != null)
                {
                    switch (Data.Type)
                    {
                        case ResourceType.Bitmap:
                            Bitmap bitmap = (Bitmap)Data.Element;
                            if (bitmap.ResourceFile != null)
                            {
                                return bitmap.ResourceFile.Name;
                            }
                            break;
                        case ResourceType.Mesh:
                            Mesh mesh = (Mesh)Data.Element;
                            if (mesh.ResourceFile != null)
                            {
                                return mesh.ResourceFile.Name;
                            }
                            break;
                    }
                }
                return null;
            }
            set
            {
                // Picks a file-name editor that matches the type. A null result from the editor
                // means nothing was chosen and the object is left unchanged.
                if (value == "<Browse folders...>")
                {
                    var fe = new HistorySnapshotUITypeEditor.EditValueProvider(PROPERTY_FILE);
                    FileNameEditor fd = null;
                    if (Data.Element != null)
                    {
                        switch (Data.Type)
                        {
                            case ResourceType.Bitmap:
                                fd = new TwoDimensionalImageFileNameEditor();
                                break;
                            case ResourceType.Mesh:
                                fd = new ThreeDimensionalImageFileNameEditor();
                                break;
                        }
                    }
                    if (fd != null)
                    {
                        object res = fd.EditValue(fe, fe, null);
                        if (res == null) return; //Nothing is chosen
                        value = res as string;
                    }
                    // An empty choice assigns the application's default resource at scale 1:
                    // Static3D for meshes, Static2D for every other type.
                    if (String.IsNullOrEmpty(value))
                    {
                        ActionFileSet(GraphicResourceProvider.GetApplicationResourceFileIdByType(Data.Type == ResourceType.Mesh ?
                            ApplicationGraphicResourceType.Static3D : ApplicationGraphicResourceType.Static2D), 1);
                    }
                    else
                    {
                        FileInfo f = new FileInfo(value);
                        if (!f.Exists)
                        {
                            throw new Exception(string.Format("Source file '{0}' doesn't exist.", value));
                        }
                        string fileExtesion = f.Extension.ToLower();
                        // The extension is lowercased before comparing. A mesh extension is
                        // accepted only for the Mesh type. Any other file must have a bitmap
                        // extension, so a Mesh object also accepts a bitmap file.
                        if (Data.Type != ResourceType.Mesh || !GraphicResourceProvider.MESH_EXTENSIONS_SUPPORTED.Any<string>(s => (fileExtesion == s)))
                        {
                            if (!GraphicResourceProvider.BITMAP_EXTENSIONS_SUPPORTED.Any<string>(s => (fileExtesion == s)))
                            {
                                throw new Exception(string.Format("The source file type '{0}' isn't supported graphic format.", fileExtesion));
                            }
                        }
                        // The insert dialog, given the scene's BaseUnit, supplies the resource
                        // file and scale to use. Cancelling leaves the object unchanged. The
                        // assignment runs under a progress label with a wait cursor, which is
                        // reset in finally.
                        InsertStaticObjectDialog dlg = new InsertStaticObjectDialog(f, ((Scene)Data.Owner).BaseUnit);
                        if (dlg.ShowDialog() == System.Windows.Forms.DialogResult.Cancel) return;
                        CProgress.ShowLabel(delegate(CProgress p)
                        {
                            try
                            {
                                p.Cursor = System.Windows.Forms.Cursors.WaitCursor;
                                p.Label = "Assigning image...";
                                ActionFileSet(dlg.ResourceFile.ID, dlg.Scale);                                
                            }
                            finally
                            {
                                p.Cursor = System.Windows.Forms.Cursors.Default;
                            }
                        });
                    }
                    return;
                }
                // Library path: the chosen library item feeds the insert dialog. Only that
                // dialog's resource file ID and scale are used; the reassigned value is not read
                // again.
                if (value == "<Browse library...>")
                {
                    var dlg = new LibraryBrowserDialog(Data.Type);
                    if (dlg.ShowDialog() == System.Windows.Forms.DialogResult.OK)
                    {
                        value = dlg.SelectedItem.Name;
                        InsertStaticObjectDialog isoDlg = new InsertStaticObjectDialog(dlg.SelectedItem.Data as LibraryResource, ((Scene)Data.Owner).BaseUnit);
                        if (isoDlg.ShowDialog() == System.Windows.Forms.DialogResult.Cancel) return; 
                        CProgress.ShowLabel(delegate(CProgress p)
                        {
                            try
                            {
                                p.Cursor = System.Windows.Forms.Cursors.WaitCursor;
                                p.Label = "Assigning image...";
                                ActionFileSet(isoDlg.ResourceFile.ID, isoDlg.Scale);         
                            }
                            finally
                            {
                                p.Cursor = System.Windows.Forms.Cursors.Default;
                            }
                        });
                        dlg.Dispose();
                    }
                    else
                    {
                        dlg.Dispose();
                    }
                    return;                    
                }
                // Any other value is looked up by name in the root Visualization's graphic
                // resource library. An unknown name does nothing.
                ResourceFile rfi = ((ELDENIA.Arena3D.Design.Visualization)Data.Root).Library.GraphicResources.GetByName(value);
                if (rfi != null)
                {
                    var isoDlg = new InsertStaticObjectDialog(rfi, ((Scene)Data.Owner).BaseUnit);
                    if (isoDlg.ShowDialog() == System.Windows.Forms.DialogResult.Cancel) return; 
                    CProgress.ShowLabel(delegate(CProgress p)
                    {
                        try
                        {
                            p.Cursor = System.Windows.Forms.Cursors.WaitCursor;
                            p.Label = "Assigning image...";
                            ActionFileSet(isoDlg.ResourceFile.ID, isoDlg.Scale);
                        }
                        finally
                        {
                            p.Cursor = System.Windows.Forms.Cursors.Default;
                        }
                    });
                }
                return;
            }
        }

        /// <summary>
        /// Records an undoable swap of the element's resource file and the object's scale. It
        /// captures the old file ID, the object scale and, for meshes only, the mesh element's own
        /// scale (0 for bitmaps). Redo sets the mesh element scale to 1, and undo puts the captured
        /// value back. Both closures raise a File change on success.
        /// </summary>
        public void ActionFileSet(string newResFileID, double newScale)
        {
            // The casts assume Element matches Type: Mesh for the Mesh type, Bitmap for every
            // other type.
            string oldResFileID = (Data.Type == ResourceType.Mesh ? ((Mesh)Data.Element).ResourceFileID : ((Bitmap)Data.Element).ResourceFileID);
            double oldScale = Data.Scale;
            double oldElementScale = (Data.Type == ResourceType.Mesh ? ((Mesh)Data.Element).Scale : 0);
			ActionHistoryPath path = GetRootPath();
            History.DoAction(
                delegate(ActionState s)
                {
                    PGWStaticGraphicObject bc = (PGWStaticGraphicObject) GetContextByRootPath(path);
                    if (bc != null)
                    {
                        StaticGraphicsObject sgo = bc.Data;
                        // The library is reached through the owner chain: the object's owner is a
                        // Scene, and that Scene's owner is the Visualization.
                        Library library = ((ELDENIA.Arena3D.Design.Visualization)((Scene)((StaticGraphicsObject)sgo).Owner).Owner).Library;
                        ResourceFile resFile = null;
                        try
                        {
                            // An exception from the indexer is swallowed, so resFile stays null
                            // and the action returns false, changing nothing.
                            resFile = library.GraphicResources[newResFileID];
                        }
                        catch { }                        
                        if (resFile != null)
                        {
                            if (sgo.Type == ResourceType.Mesh)
                            {
                                ((Mesh)sgo.Element).ResourceFile = resFile;
                                ((Mesh)sgo.Element).Scale = 1;
                            }
                            else
                            {
                                ((Bitmap)sgo.Element).ResourceFile = resFile;
                            }
                            sgo.Scale = newScale;
                            bc.OnPropertyChanged(new PropertyChangedArgs(PROPERTY_FILE));
                            return true;
                        }
                    }
                    return false;
                },
                delegate(ActionState s)
                {
                    PGWStaticGraphicObject bc = (PGWStaticGraphicObject)GetContextByRootPath(path);
                    if (bc != null)
                    {
                        StaticGraphicsObject sgo = bc.Data;
                        Library library = ((ELDENIA.Arena3D.Design.Visualization)((Scene)((StaticGraphicsObject)sgo).Owner).Owner).Library;
                        ResourceFile resFile = null;
                        try
                        {
                            // The same lookup, for the previous file ID; if it fails, undo changes
                            // nothing and returns false.
                            resFile = library.GraphicResources[oldResFileID];
                        }
                        catch { }
                        if (resFile != null)
                        {
                            if (sgo.Type == ResourceType.Mesh)
                            {
                                ((Mesh)sgo.Element).ResourceFile = resFile;
                                ((Mesh)sgo.Element).Scale = oldElementScale;
                            }
                            else
                            {
                                ((Bitmap)sgo.Element).ResourceFile = resFile;
                            }
                            sgo.Scale = oldScale;
                            bc.OnPropertyChanged(new PropertyChangedArgs(PROPERTY_FILE));
                            return true;
                        }
                    }
                    return false;
                }
            );            
        }


        /// <summary>
        /// TwoDFile and ThreeDFile both read and write File and differ only in their converter
        /// parameters. The constructor hides whichever one does not fit the type. Here the
        /// converter gets the Bitmap type and four image extensions.
        /// </summary>
        [TypeConverter(typeof(LibraryFileConverter))]
		[Category("Basic")]
        [LibraryFileConverterParameters(Arena3D.Design.ResourceType.Bitmap, true, new string[] { ".png", ".bmp", ".jpg", ".jpeg" })]
        public string TwoDFile
        {
            get { return this.File; }
            set { this.File = value; }
        }

        /// <summary>
        /// The converter gets the Mesh type and an empty extension list.
        /// </summary>
        [TypeConverter(typeof(LibraryFileConverter))]
		[Category("Basic")]
        [LibraryFileConverterParameters(Arena3D.Design.ResourceType.Mesh, true, new string[0])]
        public string ThreeDFile
        {
            get { return this.File; }
            set { this.File = value; }
        }

        #endregion

        #endregion
    }
}
