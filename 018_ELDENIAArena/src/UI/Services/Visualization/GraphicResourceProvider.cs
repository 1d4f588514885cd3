/*
 * Imports mesh and bitmap files, or resources taken from library documents, into the open
 * document's resource library. It also builds previews, sizes and scales for them through the
 * snapshot helper, and loads the built-in meshes embedded in a resource assembly. The constructor
 * reads the mesh resource attributes from that assembly and throws if the assembly cannot be
 * found; GetApplicationResource then builds stream objects from those attributes on demand and
 * caches them. The importers look up an existing entry by its lowercase file name and reuse it
 * unless both sides hold data of different lengths, in which case they generate a unique
 * "name(n).ext" name; they then add the entry and post an ObjectModified state. The unit rate and
 * mesh scale are static values shared by every caller and are set from the document's scene
 * design, and all mesh work goes through one static snapshot wrapper.
 */
using System;
using System.Linq;
using System.Collections.Generic;
using System.Drawing.Imaging;
using System.IO;

using ELDENIA.ADK.UI;
using ELDENIA.ADK.UI.Registration;
using ELDENIA.ADK.UI.Services;
using ELDENIA.ADK.UI.States;
using ELDENIA.ADK.UI.BusinessClasses;
using ELDENIA.Arena.UI.Visualization;
using ELDENIA.Arena.UI.Visualization.StreamConversions;
using ELDENIA.Arena3D.Design;
using Design = ELDENIA.Arena3D.Design;


namespace ELDENIA.Arena.UI.Services.Visualization
{
    /// <summary>
    /// Registered as an automatically started service that lists the data access provider by name;
    /// that provider's document port is what Initialize, GetLibraryObject, GetRootData and
    /// UpdateApplicationMeshesScale read.
    /// </summary>
    [ServiceProvider(ServiceStartup.Auto, new string[] { "CDataAccessServiceProvider" })]
    public class GraphicResourceProvider :
        IPackageService,
        IDisposable
    {
        #region Constants and Fields

        /// <summary>
        /// Assembly where application graphic resources are located.
        /// </summary>
        private const string GRAPHIC_RESOURCE_ASSEMBLY = "VisResources.dll";

        // Edge lengths in pixels of the square previews; GetSize maps each PreviewImageSizeType to
        // one of these, and any unlisted value gets the medium size.
        private const int IMAGE_SIZE_SMALL = 64;
        private const int IMAGE_SIZE_MEDIUM = 128;
        private const int IMAGE_SIZE_LARGE = 256;
        private const int IMAGE_SIZE_VERY_LARGE = 512;

        // These factors are chained by GetReferenceUnitRate, for example Mile to feet to inches
        // before the final inch-to-centimeter step.
        private const double FOOT_TO_INCH = 12;
        private const double INCH_TO_METERS = 0.0254;
        private const double MILE_TO_FEET = 5280;

        // Entries are lowercase and include the dot, because callers compare them with the
        // lowercased result of Path.GetExtension.
        public static string[] BITMAP_EXTENSIONS_SUPPORTED = new string[] { ".png", ".bmp", ".jpg", ".jpeg" };

        // GetResourceTypeByFileExtension checks this list before the bitmap list, while
        // GetFileResourceType checks bitmaps first. No extension appears in both lists, so the
        // order does not change the result.
        public static string[] MESH_EXTENSIONS_SUPPORTED = new string[] 
		{ 
			".3ds",
			".x",
			".obj", ".md3", ".md2", ".b3d", ".ms3d", ".ply", ".irrmesh", 
			".lwo",
			".dae",
			".mesh",
			".my3D",
			".lmts", ".bsp", ".dmf", ".oct", ".csm", ".stl", ".skp" 
		 };

        // Tested with EndsWith to choose a different snapshot mask for SketchUp files, both when
        // importing and when previewing.
        public static string FILE_EXTENSION_SKETCHUP = ".skp";

        // Static, so every instance shares one wrapper: each constructor call replaces it, and
        // disposing any instance disposes and clears it for all of them.
        private static SnapshotThreadWrapper m_SnapshotThreadWrapper;
        private CStateServiceProvider m_stateService;
        // Set once by SetDocumentDirty and never cleared in this class, so the dirty state is
        // posted at most once per instance.
        private bool m_DirtyFlag;

        /// <summary>
        /// Assembly with application graphic resources.
        /// </summary>
        private System.Reflection.Assembly m_ResAssembly;

        /// <summary>
        /// A list of binarized resource files that was loaded into library.
        /// </summary>
        private Dictionary<ApplicationGraphicResourceType, CStreamObject> m_AppResStreamCache =
            new Dictionary<ApplicationGraphicResourceType, CStreamObject>();

        /// <summary>
        /// A list of resource attributes, defined via metadata attributes in m_ResAssembly assembly.
        /// </summary>
        private Dictionary<ApplicationGraphicResourceType, MeshResourceAttribute> m_AppResAttributes =
            new Dictionary<ApplicationGraphicResourceType, MeshResourceAttribute>();

        // Background color handed to the snapshot helper for mesh thumbnails in both
        // GetPreviewInfo overloads.
        public static System.Drawing.Color PreviewBackColor = System.Drawing.Color.DimGray;
        // Ratio computed by GetUnitConversionRate from the scene's display unit and base unit; it
        // stays at 1 until Initialize finds a scene design.
        public static double DisplayUnitConversionRate = 1;
        // The scene's grid size divided by ten display-unit steps; UpdateApplicationMeshesScale
        // recomputes it with the stored conversion rate.
        public static double ApplicationMeshesScale = 1;

        #endregion Constants and Fields

        #region Constructors and Destructors

        // The order of steps matters: the shared snapshot wrapper is created before the resource
        // attributes are loaded, and a missing resource assembly throws from here, so construction
        // fails.
        public GraphicResourceProvider()
        {
            m_DirtyFlag = false;
            m_stateService = ELDENIA.ADK.UI.Services.CStateServiceProvider.Instance;
            m_SnapshotThreadWrapper = new SnapshotThreadWrapper();
            LoadApplicationResourceAttributes();
        }

        // Does nothing when no document or one without SceneDesign is open, which leaves the static rates at
        // their current values (1 at start).
        public void Initialize()
        {
            // Requires the document port to be a DataAccessPort. When the root is not a
            // BCVisualization, data is null and the static values are left untouched.
            var data = (ELDENIA.ADK.UI.Services.CDataAccessServiceProvider.Instance.DocumentPort as ELDENIA.ADK.UI.DataAccessPort).DocumentRoot as ELDENIA.Arena.Logic.BCVisualization;
            if (data != null && data.Data.SceneDesign != null)
            {
                // The result is rate(base) / rate(display). For example, with the display unit
                // Meter and the base unit Millimeter, it is 0.1 / 100 = 0.001.
                DisplayUnitConversionRate = GetUnitConversionRate(data.Data.SceneDesign.DisplayUnit, data.Data.SceneDesign.BaseUnit);
                // With GridSize 10 and a rate of 1, the scale is 10 / (1 * 10) = 1; with a rate of
                // 0.001 it becomes 10 / 0.01 = 1000. The rate from GetReferenceUnitRate is never
                // zero, so the division is defined.
                ApplicationMeshesScale = data.Data.SceneDesign.GridSize / (DisplayUnitConversionRate * 10);
            }
        }

        // Explicit interface implementation, so it runs only through an IDisposable reference. It
        // drops the cached application streams and the assembly reference, then disposes the
        // static wrapper shared by every instance.
        void IDisposable.Dispose()
        {
            if (m_AppResStreamCache != null)
            {
                m_AppResStreamCache.Clear();
                m_AppResStreamCache = null;
                m_ResAssembly = null;
            }

            if (m_SnapshotThreadWrapper != null)
            {
                m_SnapshotThreadWrapper.Dispose();
                m_SnapshotThreadWrapper = null;
            }
        }

        #endregion Constructors and Destructors

        #region Properties

        public static GraphicResourceProvider Instance
        {
            get
            {
                // Looks up the instance registered with the service manager by type; the `as` cast
                // yields null when no such service is registered.
                return ELDENIA.ADK.UI.CServiceManager.Instance.Services[typeof(GraphicResourceProvider)] as GraphicResourceProvider;
            }
        }

        public SnapshotThreadWrapper SnapshotMaker
        {
            get
            {
                return m_SnapshotThreadWrapper;
            }
        }

	    #endregion Properties

	    #region Methods

        // Keeps only the last two dot-separated parts of a name, which removes the dotted prefix
        // of a manifest resource name. For example, "a.b.tex.png" becomes "tex.png". "tex.png"
        // stays as it is because the backward search from index 2 finds no second dot, and ".png"
        // stays as it is because the only dot is at index 0.
        private string TrimResourceFileNamePrefix( string fileName )
        {
            string result = fileName;
            int index = fileName.LastIndexOf('.');
            if ( index > 0 )
            {
                index = fileName.LastIndexOf('.', index - 1);
                if ( index > -1 )
                {
                    result = fileName.Substring(index + 1);
                }
            }
            return result;
        }

        private void LoadApplicationResourceAttributes()
        {
            // A null result means the assembly was not found, and the constructor then fails with
            // the exception below.
            m_ResAssembly = ReflectionHelper.ProbeAssembly(GRAPHIC_RESOURCE_ASSEMBLY);
            if ( m_ResAssembly == null )
            {
                throw new Exception(string.Format("Cannot locate graphic resources assembly: {0}.", GRAPHIC_RESOURCE_ASSEMBLY));
            }

            // Reads assembly-level attributes only, not inherited ones; each attribute describes
            // one built-in resource by ID, resource name and texture list.
            var types = m_ResAssembly.GetCustomAttributes(typeof(MeshResourceAttribute), false) as MeshResourceAttribute[];
			ApplicationGraphicResourceType resType;
            foreach ( var attr in types )
            {
				// An ID that does not parse into an ApplicationGraphicResourceType is reported and
				// skipped instead of failing the constructor. A second attribute with the same ID
				// makes Dictionary.Add throw, which does fail the constructor.
				if ( Enum.TryParse(attr.ID, out resType) )
				{
					m_AppResAttributes.Add(resType, attr);
				}
				else
				{
					CReports.ReportError( new NotSupportedException(string.Format("Attempt to load non-supported type of application graphic resource: {0}", attr.ID)) );
				}
            }
        }

        private void SetDocumentDirty()
        {
            // If it's already dirty, don't bother setting it again
            if ( !m_DirtyFlag )
            {
                // Reads the current dirty state first, so a new state is posted only when no dirty
                // state exists yet or the existing one is false.
                var state = ELDENIA.ADK.UI.Services.CStateServiceProvider.Instance.GetState(typeof(ELDENIA.ADK.UI.States.DataAccess_Dirty)) as ELDENIA.ADK.UI.States.DataAccess_Dirty;
				if ( state == null || !state.Value )
				{
	                ELDENIA.ADK.UI.Services.CStateServiceProvider.Instance.SetState(new ELDENIA.ADK.UI.States.DataAccess_Dirty(true));
				}
                // The local flag is set even when another component had already marked the
                // document dirty, so later calls return at once.
                m_DirtyFlag = true;
            }
        }

        // Returns the document's library, but only when a scene design is present; a document
        // without one makes this throw, which aborts the callers that import resources.
        private Library GetLibraryObject()
        {
            var data = (ELDENIA.ADK.UI.Services.CDataAccessServiceProvider.Instance.DocumentPort as ELDENIA.ADK.UI.DataAccessPort).DocumentRoot as ELDENIA.Arena.Logic.BCVisualization;
            if (data.Data.SceneDesign != null)
            {
                return data.Data.Library;
            }
            else
                throw new Exception("The project doesn't contain visualization Scene design object.");
        }

        // Unlike GetResourceTypeByFileExtension, this returns None instead of throwing, and it
        // also does so for an empty path or a file that does not exist.
        public ResourceType GetFileResourceType(string filePath)
        {
            if (!string.IsNullOrEmpty(filePath) && File.Exists(filePath))
            {
                if (BITMAP_EXTENSIONS_SUPPORTED.Any<string>(s => Path.GetExtension(filePath).ToLower() == s))
                    return ResourceType.Bitmap;
                else if (MESH_EXTENSIONS_SUPPORTED.Any<string>(s => Path.GetExtension(filePath).ToLower() == s))
                    return ResourceType.Mesh;
            }
            return ResourceType.None;
        }

        // Convenience overload that discards the isNew flag.
        public ResourceFile AddFileToLibrary(string filePath)
        {
            bool isnew;
            return AddFileToLibrary(filePath, out isnew);
        }

        // isNew ends true only when a new mesh entry is created; a new bitmap entry or a reused
        // entry leaves it false. The method returns null for an empty path or a missing file.
        public ResourceFile AddFileToLibrary(string filePath, out bool isNew)
        {
            isNew = false;
            ResourceFile resFile = null;
            if (!string.IsNullOrEmpty(filePath))
            {
                // A relative path is first stripped of a leading ".\" and then has forward slashes
                // converted, so File.Exists resolves it against the current directory. For
                // example, ".\models\car.obj" becomes "models\car.obj".
                if (!Path.IsPathRooted(filePath))
                {
                    if (filePath.StartsWith(@"." + Path.DirectorySeparatorChar))
                    {
                        filePath = filePath.Substring(2);
                    }
                    filePath = filePath.Replace(@"/", Path.DirectorySeparatorChar.ToString());
                }
                if (File.Exists(filePath))
                {
                    // The lowercased name is the library key, so two imports that differ only in
                    // letter case map to the same entry.
                    string fileName = Path.GetFileName(filePath).ToLower();
                    // The stream is opened before the library lookup. Ownership passes to the
                    // entry when the stream is attached below; otherwise the stream is closed.
                    Stream inputStream = new FileStream(filePath, FileMode.Open, FileAccess.Read, FileShare.Read);
                    LibraryGraphicResources libResources = GetLibraryObject().GraphicResources;
                    resFile = libResources.GetByName(fileName);
                    // When a different resource was copied and pasted again it replaced existing resource
                    if (resFile != null && resFile.ResourceStream != null && inputStream.Length != resFile.ResourceStream.Length)
                    {	// resource is not the same, create a new name and new one
                        resFile = null;
                        string name = fileName;
                        int i = 0;
                        // The loop first tries the plain name. If "box.obj" is taken, it tries
                        // "box(1).obj", then "box(2).obj", and so on, until the library reports a
                        // name as unique.
                        while (!GetLibraryObject().IsResourceFileNameUnique(null, name))
                        {
                            i++;
                            name = string.Format("{0}({1}){2}", Path.GetFileNameWithoutExtension(fileName), i, Path.GetExtension(fileName));
                        }
                        fileName = name;
                    }
                    // Holds the paths of files the snapshot reports as dependencies of a new mesh;
                    // it stays null for bitmaps and reused entries.
                    string[] newFiles = null;
                    if (resFile == null)
                    {
                        // Throws for an extension that is neither a mesh nor a bitmap; the input
                        // stream opened above is closed before the exception goes on.
                        ResourceType resType;
                        try
                        {
                            resType = GetResourceTypeByFileExtension(filePath);
                        }
                        catch
                        {
                            inputStream.Close();
                            throw;
                        }
                        // Adds the entry under the possibly renamed name, with the type taken from
                        // the file extension.
                        resFile = libResources.Add(fileName, resType);
						// snapshot for thumbnail and size info
						if (resType == ResourceType.Mesh)
						{
                            var snapshotThreadObj = SnapshotMaker; // doesn't allow creating instance from differente threads
							try
							{
								MultiactionParams parameters = new MultiactionParams();
								// The mask value differs only for SketchUp files; both values are
								// passed to Multiaction unchanged.
								if ( fileName.EndsWith(FILE_EXTENSION_SKETCHUP) )
								{
									parameters.mask = 0x1046;
								}
								else 
								{
									parameters.mask = 0x1006;	// get everything from file
								}
								parameters.path = filePath;
								parameters.stream = null;
								// The snapshot reads the file from its path. A failure is reported
								// and the import goes on, leaving the new entry without frame
								// count or unit information.
								MultiactionResults results = snapshotThreadObj.Multiaction(parameters);
								resFile.NumberOfFrames = results.FramesCount;
								resFile.Units = results.Units;
                                var newFilesList = results.Dependencies;
                                if ( newFilesList != null && newFilesList.Count > 0 )
                                {
                                    newFiles = newFilesList.ToArray();
                                }
							}
							catch ( Exception ex )
							{
								CReports.ReportError(ex);
							}
							// Placed after the try/catch, so a mesh entry counts as new even when
							// its snapshot failed.
							isNew = true;
						}
                        // Wrapping the entry in a business class and posting an Added modification
                        // lets state-service listeners react to the new library entry.
                        var bcRes = CDataAccessServiceProvider.Instance.CreateBusinessClass(resFile) as BCBase;
                        var docState = new ELDENIA.ADK.UI.States.DataAccess_ObjectModified(bcRes, ModificationType.Added);
                        m_stateService.SetState(docState);
                    }
                    // Only an entry without data receives the opened stream. A reused entry that
                    // already has data keeps its own stream, and the input stream is closed in the
                    // else branch.
                    if (resFile != null && resFile.ResourceStream == null)
                    {
                        resFile.ResourceStream = inputStream;
                        if (newFiles != null)
                        {
                            foreach (var fPath in newFiles)
                            {
                                // The dependency name becomes relative to the imported file's
                                // folder, written with forward slashes. For example, with filePath
                                // "C:\m\car.obj" and dependency "C:/m/tex/paint.png", the name is
                                // "tex/paint.png".
                                string resName = fPath.Replace(Path.GetDirectoryName(filePath).Replace('\\', '/') + "/", "");
                                try
                                {
                                    // Each dependency is stored as a bitmap under the mesh entry.
                                    // A dependency file that cannot be found is passed over
                                    // without a report, and the remaining dependencies are still
                                    // processed.
                                    ResourceFile resDepFile = resFile.Dependencies.Add(resName, ResourceType.Bitmap);
                                    FileStream inputDepStream = new FileStream(fPath, FileMode.Open, FileAccess.Read, FileShare.Read);
                                    resDepFile.ResourceStream = inputDepStream;
                                }
                                catch (FileNotFoundException)
                                {
                                }
                            }
                        }
                    }
                    else
                    {
                        // The file's data is not kept, so the stream opened above is closed.
                        inputStream.Close();
                    }
                }
                else
                {
                    // A missing file is reported to the user as a warning, and the method returns
                    // null.
                    CReports.ReportInfo("Invalid file path", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning);
                }
            }
            return resFile;
        }

        // Convenience overload that discards the isNew flag.
        public ResourceFile AddFileToLibrary(LibraryResource libResource)
        {
            bool isnew;
            return AddFileToLibrary(libResource, out isnew);
        }

        // Imports a resource held in a library document by copying its data. Unlike the path
        // overload, the type and mesh metadata come from libResource itself instead of from a
        // snapshot.
        public ResourceFile AddFileToLibrary(LibraryResource libResource, out bool isNew)
        {
            isNew = false;
            ResourceFile resFile = null;
            if (libResource != null)
            {
                // Only the file-name part of the resource name, lowercased, is used as the library
                // key, matching the path overload.
                string fileName = Path.GetFileName(libResource.Name).ToLower();
                LibraryGraphicResources libResources= GetLibraryObject().GraphicResources;
                resFile = libResources.GetByName(fileName);
                if (resFile != null)
                {
					try
					{
						// Skip clone if already exist
						if (resFile.ResourceStream != null && libResource.Data.Length != resFile.ResourceStream.Length)
						{	// resource is not the same, create a new name and new one
							resFile = null;
							string name = fileName;
							int i = 0;
							// Same renaming scheme as the path overload: the plain name first,
							// then "name(1).ext", "name(2).ext" and so on until the name is
							// unique.
							while (!GetLibraryObject().IsResourceFileNameUnique(null, name))
							{
								i++;
								name = string.Format("{0}({1}){2}", Path.GetFileNameWithoutExtension(fileName), i, Path.GetExtension(fileName));
							}
							fileName = name;
						}
					}
					catch 
					{	// resource file must be in a raw state create just stream and data info
						// Any exception while comparing the lengths ends up here. Dropping the
						// stream makes the copy step below refill this same entry from libResource
						// instead of creating a new one.
						resFile.ResourceStream = null;
						if (libResource.Type == ResourceType.Mesh)
						{
							resFile.NumberOfFrames = libResource.NumberOfFrames;
							resFile.PolygonCount = libResource.PolygonCount;
							resFile.Units = libResource.Units;
							isNew = true;
						}
					}
                }
                // Reached when no entry had the name or when the lengths differed; the new entry
                // is announced through the same Added state as in the path overload.
                if (resFile == null)
                {
                    // The type is taken from the library resource itself, so no extension check is
                    // done and an unsupported extension does not throw here.
                    ResourceType resType = libResource.Type;
                    resFile = libResources.Add(fileName, resType);
                    if (resType == ResourceType.Mesh)
                    {
                        resFile.NumberOfFrames = libResource.NumberOfFrames;
                        resFile.PolygonCount = libResource.PolygonCount;
                        resFile.Units = libResource.Units;
                        isNew = true;
                    }
                    var bcRes = CDataAccessServiceProvider.Instance.CreateBusinessClass(resFile) as BCBase;
                    var docState = new ELDENIA.ADK.UI.States.DataAccess_ObjectModified(bcRes, ModificationType.Added);
                    m_stateService.SetState(docState);
                }
                if (resFile != null && resFile.ResourceStream == null)
                {
                    // Data is copied into a new MemoryStream, so the library entry does not depend
                    // on the library document's stream after the caller disposes the document; the
                    // copy is rewound, so its readers start at its beginning.
                    resFile.ResourceStream = new MemoryStream();
					// The source is rewound when possible so that all of its data is copied; a
					// stream that cannot seek is copied from its current position.
					if (libResource.Data.CanSeek)
					{
						libResource.Data.Position = 0;
					}
                    libResource.Data.CopyTo(resFile.ResourceStream);
                    resFile.ResourceStream.Position = 0;
                    if (libResource.Dependencies.Count > 0)
                    {
                        foreach (ResourceDependency dep in libResource.Dependencies)
                        {
							try
							{
                            // Each dependency is stored as a bitmap with its own in-memory copy. A
                            // failure on one dependency is swallowed, so the remaining
                            // dependencies are still copied.
                            ResourceFile depRes = resFile.Dependencies.Add(dep.Name, ResourceType.Bitmap);
                            depRes.ResourceStream = new MemoryStream();
							if ( dep.Data.CanSeek )
							{
								dep.Data.Position = 0;
							}
                            dep.Data.CopyTo(depRes.ResourceStream);
                            depRes.ResourceStream.Position = 0;
							}
							catch {}
                        }
                    }
                }
            }
            return resFile;
        }

        // Only meshes are queried through the snapshot helper, using the stream object built by
        // GetResourceFileStream; bitmaps and other types give Undefined.
        public UnitType GetUnitType(ResourceFile resFile)
        {
			UnitType ut = UnitType.Undefined;
			if ( ResourceType.Mesh == resFile.Type )
			{
				ut = SnapshotMaker.GetMeshUnitType(GetResourceFileStream(resFile));
			}
			return ut;
        }

        // Mesh sizes come from the snapshot helper, and a null answer becomes Vector.Empty. A
        // bitmap's size is its pixel size times scale, with Z set to 0: a 200x100 bitmap at scale
        // 0.5 gives (100, 50, 0). Any other type gives (0, 0, 0).
        public Design.Vector GetImageSizeByScale(ResourceFile resFile, double scale, Design.Vector rotation, int animFrame)
        {
            Design.Vector result = new Design.Vector(0, 0, 0);
            switch (resFile.Type)
            {
                case ResourceType.Mesh:
                    {
                        var streamObj = GetResourceFileStream(resFile);
						result = SnapshotMaker.GetMeshSize(streamObj, scale, rotation, animFrame);
						if (result == null)
						{
							result = Design.Vector.Empty;
						}
						break;
                    }
                case ResourceType.Bitmap:
                    {
						var bmp = new System.Drawing.Bitmap(resFile.ResourceStream);
                        result.X = bmp.Width * scale;
                        result.Y = bmp.Height * scale;
						result.Z = 0;
                        break;
                    }
            }

            return result;
        }

        // Meshes are delegated to the snapshot helper. A bitmap uses a single axis: size (50, 0)
        // on a 200-pixel-wide image gives 0.25. When both X and Y are non-zero the result stays 1,
        // and when both are zero the first branch gives 0. Other types return 1.
        public double GetImageScaleBySize(ResourceFile resFile, Design.Vector size, Design.Vector rotation, int animFrame)
        {
            double result = 1f;
            switch (resFile.Type)
            {
                case ResourceType.Mesh:
                    {
                        var streamObj = GetResourceFileStream(resFile);
                        result = SnapshotMaker.GetMeshScale(streamObj, size, rotation, animFrame);
                        break;
                    }
                case ResourceType.Bitmap:
                    {
						var bmp = new System.Drawing.Bitmap(resFile.ResourceStream);
                        if (size.Y == 0)
                            result = size.X / bmp.Width;
                        else if (size.X == 0)
                            result = size.Y / bmp.Height;
                        break;
                    }
            }

            return result;
        }

        // Previews a file on disk without adding it to the library. The default mask, unlike the
        // entry overload's default, also asks for the frame count. An unsupported extension throws
        // from GetResourceTypeByFileExtension, and that exception is not caught here.
        public PreviewInfo GetPreviewInfo(string path, CameraViewType view, PreviewImageSizeType imageSize,
            Design.Vector position, Design.Vector rotation, SnapshotAction mask = SnapshotAction.Thumbnail | SnapshotAction.Size | SnapshotAction.FramesCount)
        {
            PreviewInfo result = new PreviewInfo();

            if (!string.IsNullOrEmpty(path))
            {
                // Uses the same relative-path normalization as AddFileToLibrary, so both methods
                // accept the same path forms.
                if (!Path.IsPathRooted(path))
                {
                    if (path.StartsWith(@"." + Path.DirectorySeparatorChar))
                    {
                        path = path.Substring(2);
                    }
                    path = path.Replace(@"/", Path.DirectorySeparatorChar.ToString());
                }
                if (File.Exists(path))
                {
                    result.FileName = path;
                    result.ResourceType = GetResourceTypeByFileExtension(path);
                    // Unknown size values fall back to 128 pixels through GetSize.
                    int imageSizePx = GetSize(imageSize);

                    switch (result.ResourceType)
                    {
                        case ResourceType.Mesh:
                            {
                                var snapshotThreadObj = SnapshotMaker; // doesn't allow creating instance from differente threads
                                try
                                {
                                    MultiactionParams parameters = new MultiactionParams();
                                    // set the proper mask and in case of .sketchup add mesh file loading to obtain
                                    // info about units and disable texture loading, it is not necessary
                                    if (path.EndsWith(FILE_EXTENSION_SKETCHUP))
                                    {
                                        parameters.mask = (int)(mask | SnapshotAction.WriteMesh | SnapshotAction.DisableTextures);
                                    }
                                    else
                                    {
                                        parameters.mask = (int)(mask | SnapshotAction.WriteMesh); // get everything from file
                                    }
                                    parameters.path = path;
                                    parameters.stream = null;
                                    parameters.positionForThumbnail = position;
                                    parameters.rotationForThumbnail = rotation;
                                    parameters.width = imageSizePx;
                                    parameters.height = imageSizePx;
                                    parameters.scaleForSize = 1f;
                                    parameters.scaleForThumbnail = 1f;
                                    parameters.frameForSize = 0;
                                    parameters.frameForThumbnail = 0;
                                    // Converted by numeric value, so the members of CameraViewType
                                    // have to line up with those of EnumSMCameraPosition.
                                    parameters.cameraPosition = (EnumSMCameraPosition)view;
                                    parameters.backColor = PreviewBackColor;
									parameters.bShowReferenceCross = false;
                                    // Any failure in the snapshot is reported, and the preview is
                                    // returned with only its file name and type filled in.
                                    MultiactionResults results = snapshotThreadObj.Multiaction(parameters);
                                    result.Thumbnail = results.Thumbnail;
                                    result.Size = results.Size;
                                    result.NumberOfFrames = results.FramesCount;
                                    result.PolygonCount = results.PolygonCount;
                                    result.Units = results.Units;
                                    var dependenciesList = results.Dependencies;
                                    if (dependenciesList != null && dependenciesList.Count > 0)
                                    {
                                        foreach(var str in dependenciesList)
                                        {
                                            result.Dependencies.Add(str );
                                        }
                                    }
                                }
                                catch (Exception ex)
                                {
                                    CReports.ReportError(ex);
                                }
                                break;
                            }
                        case ResourceType.Bitmap:
                            {
                                using (System.Drawing.Image originalImage = System.Drawing.Image.FromFile(path))
                                {
                                    // The thumbnail is stretched into a square of imageSizePx on
                                    // each side, so the image's aspect ratio is not kept. It is a
                                    // separate bitmap, so disposing the original afterwards is
                                    // fine.
                                    result.Thumbnail = new System.Drawing.Bitmap(originalImage, imageSizePx, imageSizePx);
                                }
                                using (System.Drawing.Bitmap image = new System.Drawing.Bitmap(path))
                                {
                                    // The size is the image's pixel dimensions, read by loading
                                    // the file a second time.
                                    result.Size = new Design.Vector(image.Width, image.Height, 0);
                                }
                                result.NumberOfFrames = 1;
                                // Bitmaps are always reported in inches with a single frame.
                                result.Units = UnitType.Inch;
                                break;
                            }
                    }
                }
                else
                {
                    CReports.ReportInfo("Invalid file path", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning);
                }
            }
            return result;
        }

        // Previews an entry that is already in the library, reading it from its stream instead of
        // a path. The mask is passed as given, without WriteMesh, and the default mask does not
        // include the frame count.
        public PreviewInfo GetPreviewInfo(ResourceFile resFile, CameraViewType view, PreviewImageSizeType imageSize,
            Design.Vector position, Design.Vector rotation, SnapshotAction mask = SnapshotAction.Thumbnail | SnapshotAction.Size)
        {
            PreviewInfo result = new PreviewInfo();
            if (resFile != null)
            {
                result.FileName = resFile.Name;
                result.ResourceType = resFile.Type;
                int imageSizePx = GetSize(imageSize);

                switch (result.ResourceType)
                {
                    case ResourceType.Mesh:
                        {
                            try
                            {
                                MultiactionParams parameters = new MultiactionParams();
                                parameters.mask = (int)mask;
                                parameters.path = null;
                                // GetResourceFileStream resolves application resources through the
                                // shared cache, and otherwise wraps the entry's own stream and
                                // dependencies.
                                parameters.stream = GetResourceFileStream(resFile);
                                parameters.positionForThumbnail = position;
                                parameters.rotationForThumbnail = rotation;
                                parameters.width = imageSizePx;
                                parameters.height = imageSizePx;
                                parameters.scaleForSize = 1f;
                                parameters.scaleForThumbnail = 1f;
                                parameters.frameForSize = 0;
                                parameters.frameForThumbnail = 0;
                                parameters.cameraPosition = (EnumSMCameraPosition)view;
                                parameters.backColor = PreviewBackColor;
								parameters.bShowReferenceCross = false;
                                MultiactionResults results = SnapshotMaker.Multiaction(parameters);
                                result.Thumbnail = results.Thumbnail;
                                result.Size = results.Size;
                                result.NumberOfFrames = results.FramesCount;
                                result.PolygonCount = results.PolygonCount;
                                // Units come from the stored entry rather than from the snapshot
                                // results, unlike the path overload.
                                result.Units = resFile.Units;
                                var dependenciesList = results.Dependencies;
                                if (dependenciesList != null && dependenciesList.Count > 0)
                                {
                                    foreach (var str in dependenciesList)
                                    {
                                        result.Dependencies.Add(str);
                                    }
                                }
                            }
                            catch (Exception ex)
                            {
                                CReports.ReportError(ex);
                            }
                            break;
                        }
                    case ResourceType.Bitmap:
                        {
                            // GDI+ reads the image from the entry's stream at its current
                            // position. The using block disposes only the image, not the stream.
                            using (System.Drawing.Image originalImage = System.Drawing.Image.FromStream(resFile.ResourceStream))
                            {
								try
								{
									result.Thumbnail = new System.Drawing.Bitmap(originalImage, imageSizePx, imageSizePx);
									result.Size = new Design.Vector(originalImage.Width, originalImage.Height, 0);
								}
								catch( OutOfMemoryException )
								{	// unrecognised format
									result.Thumbnail = null;
									result.Size = Design.Vector.Empty;
									CReports.ReportInfo("Failed to assign the file for the 2D Image!\r\n It is typically caused by low graphic resources.", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning);
								}
                            }
                            result.NumberOfFrames = 1;
                            result.Units = UnitType.Inch;
                            break;
                        }
                }
            }
            return result;
        }

        // Returns the cached object when one exists, so repeated calls share the same streams. A
        // type without a loaded attribute throws KeyNotFoundException.
        public CStreamObject GetApplicationResource(ApplicationGraphicResourceType resourceType)
        {
            if (m_AppResStreamCache.ContainsKey(resourceType))
            {
                return m_AppResStreamCache[resourceType];
            }

            if (m_AppResAttributes.ContainsKey(resourceType))
            {
                var attr = m_AppResAttributes[resourceType];
                var streamObj = new CStreamObject();
                // The main resource keeps its full manifest name, while texture names are trimmed
                // to their last two dotted parts below.
                streamObj.FileName = attr.ResourceName;

                // load resource stream
                streamObj.StreamData = m_ResAssembly.GetManifestResourceStream(attr.ResourceName);
                if (attr.Textures != null)
                {
                    // load resources
                    streamObj.Resources = new List<CStreamObject>();
                    foreach (string textureFilename in attr.Textures)
                    {
                        CStreamObject subStreamObj = new CStreamObject();
                        subStreamObj.FileName = TrimResourceFileNamePrefix(textureFilename);
                        subStreamObj.StreamData = m_ResAssembly.GetManifestResourceStream(textureFilename);
                        streamObj.Resources.Add(subStreamObj);
                    }
                }
                //store in cache
                m_AppResStreamCache[resourceType] = streamObj;
                return streamObj;
            }
            throw new KeyNotFoundException(string.Format("Missing application graphic resource file for '{0}' key", resourceType.ToString()));
        }

        #endregion Methods

        #region Static Methods

        // Pure mapping from the size enum to an edge length in pixels, with Medium (128) as the
        // default for any other value.
        public static int GetSize(PreviewImageSizeType sizeType)
        {
            switch (sizeType)
            {
                case PreviewImageSizeType.Small:
                    return IMAGE_SIZE_SMALL;
                case PreviewImageSizeType.Medium:
                    return IMAGE_SIZE_MEDIUM;
                case PreviewImageSizeType.Large:
                    return IMAGE_SIZE_LARGE;
                case PreviewImageSizeType.VeryLarge:
                    return IMAGE_SIZE_VERY_LARGE;
                default:
                    return IMAGE_SIZE_MEDIUM;
            }
        }

        /// <summary>
        /// Get a stream object for specified resource file.
        /// </summary>
        public static CStreamObject GetResourceFileStream(ResourceFile resFile)
        {
            // A null entry gives null, which callers such as GetImageSizeByScale pass straight to
            // the snapshot helper.
            if (resFile == null)
                return null;
            if (resFile.IsApplicationResource)
            {
                // An application resource's name must be an exact member name of
                // ApplicationGraphicResourceType, because Enum.Parse throws otherwise. Such
                // resources come from the shared instance's cache.
                ApplicationGraphicResourceType appResType = (ApplicationGraphicResourceType)Enum.Parse(
                    typeof(ApplicationGraphicResourceType), resFile.Name);
                return Instance.GetApplicationResource(appResType);
            }

            // A new wrapper is built on each call for a user resource, and its Resources list
            // stays null when the entry has no dependencies.
            var resStream = new CStreamObject();
            resStream.FileName = resFile.Name;
            resStream.StreamData = resFile.ResourceStream;

            if (resFile.Dependencies.Count > 0)
            {
                resStream.Resources = new List<CStreamObject>();
                foreach (ResourceFile dependency in resFile.Dependencies)
                {
                    CStreamObject subResStream = new CStreamObject();
                    subResStream.FileName = dependency.Name;
                    subResStream.StreamData = dependency.ResourceStream;
                    resStream.Resources.Add(subResStream);
                }
            }

            return resStream;
        }

        /// <summary>
        /// Determines the graphic resource type of a specified file by its extension.
        /// </summary>
        public static ResourceType GetResourceTypeByFileExtension(string fileName)
        {
            string fExtension = Path.GetExtension(fileName).ToLower();

            if (MESH_EXTENSIONS_SUPPORTED.Any<string>(s => fExtension == s))
                return ResourceType.Mesh;
            if (BITMAP_EXTENSIONS_SUPPORTED.Any<string>(s => fExtension == s))
                return ResourceType.Bitmap;
            throw new Exception(string.Format("Data format of graphic resource file '{0}' isn't supported", fileName));
        }

        /// <summary>
        /// Get an unique identifier for a graphic resource file from application assembly by node type.
        /// </summary>
        public static string GetApplicationResourceFileIdBySceneNodeType(SceneNodeType sceneNodeType)
        {
            switch (sceneNodeType)
            {
                case SceneNodeType.Entity:
                    return "47_DEF_ENT";
                case SceneNodeType.Resource:
                    return "47_DEF_RES";
                case SceneNodeType.GlobalVariable:
                    return "47_DEF_GLO";
            }
            throw new Exception(string.Format("Graphic resource '{0}' unavailable", sceneNodeType.ToString()));
        }

        /// <summary>
        /// Get an unique identifier for a graphic resource file from application assembly by its type.
        /// </summary>
        public static string GetApplicationResourceFileIdByType(ApplicationGraphicResourceType resourceType)
        {
            switch (resourceType)
            {
                case ApplicationGraphicResourceType.Camera:
                    return "47_DEF_CAM";
                case ApplicationGraphicResourceType.Light:
                    return "47_DEF_LIG";
                case ApplicationGraphicResourceType.MidPoint:
                    return "47_DEF_POI";
                case ApplicationGraphicResourceType.HoldingPoint:
                    return "47_DEF_HPO";
                case ApplicationGraphicResourceType.Station:
                    return "47_DEF_STA";
                case ApplicationGraphicResourceType.Intersection:
                    return "47_DEF_INT";
                case ApplicationGraphicResourceType.Entity:
                    return "47_DEF_ENT";
                case ApplicationGraphicResourceType.Resource:
                    return "47_DEF_RES";
                case ApplicationGraphicResourceType.GlobalVariable:
                    return "47_DEF_GLO";
                case ApplicationGraphicResourceType.Static3D:
                    return "47_DEF_S3D";
                case ApplicationGraphicResourceType.ConnectorArrow:
                    return "47_DEF_COA";
                case ApplicationGraphicResourceType.Static2D:
                    return "47_DEF_S2D";
                case ApplicationGraphicResourceType.FontCourier:
                    return "47_DEF_COF";
                case ApplicationGraphicResourceType.SkyNiceDay:
                    return "47_DEF_SND";
                case ApplicationGraphicResourceType.SkySunSet:
                    return "47_DEF_SSS";
            }
            throw new Exception(string.Format("Graphic resource '{0}' unavailable", resourceType.ToString()));
        }

        // Recomputes the scale from the current grid size using the stored conversion rate without
        // re-reading the units. Unlike Initialize, it requires an open document with a scene
        // design.
        public static void UpdateApplicationMeshesScale()
        {
            var data = (ELDENIA.ADK.UI.Services.CDataAccessServiceProvider.Instance.DocumentPort as ELDENIA.ADK.UI.DataAccessPort).DocumentRoot as ELDENIA.Arena.Logic.BCVisualization;
            ApplicationMeshesScale = data.Data.SceneDesign.GridSize / (DisplayUnitConversionRate * 10);
        }

        // Resolves a thumbnail description into a library entry based on its origin code. An empty
        // id or origin returns null, and every exception, including the NotSupportedException for
        // an unknown origin, is swallowed and also gives null.
        public ResourceFile GetResourceFileFromThumbInfo(string xmlThumbInfo)
        {
            try
            {
                var thumbInfo = Thumbnails.GetThumbInfo(xmlThumbInfo);
                if (!string.IsNullOrEmpty(thumbInfo.FileId) && !string.IsNullOrEmpty(thumbInfo.Origin))
                {
                    ResourceFile resFile = null;
                    switch (thumbInfo.Origin)
                    {
                        case "E":
                            // Here FileId is a file path, so the file is imported through the path
                            // overload, which may add a new entry.
                            resFile = AddFileToLibrary(thumbInfo.FileId);
                            break;
                        case "R":
                            {
                                BCRootBase root = GetRootData();
                                // Here FileId is an object ID in the open document, and the result
                                // is null when that object is not a ResourceFile.
                                resFile = root.GetObjectByID(thumbInfo.FileId) as ResourceFile;
                            }
                            break;
                        case "S":
                            {
                                BCRootBase root = GetRootData();
                                SceneNodeState state = root.GetObjectByID(thumbInfo.FileId) as SceneNodeState;
                                // Here FileId names a scene node state, and the result is the
                                // resource file of its mesh.
                                resFile = state.Mesh.ResourceFile;
                            }
                            break;
                        case "L":
                            {
                                // FileId has the form "document|id", so splitting
                                // "C:\lib\a.lib|42" gives the document path and the ID. Without a
                                // '|' separator there is only one part, and null is returned.
                                var ids = thumbInfo.FileId.Split('|');
                                if (ids != null && ids.Length > 1)
                                {
                                    var doc = LibraryDocument.LoadDocument(ids[0], false);
                                    var libRes = doc.GetObjectByID(ids[1]) as LibraryResource;
                                    if (libRes != null)
                                    {
                                        resFile = AddFileToLibrary(libRes);
                                    }
                                    // The library document is disposed right after the import;
                                    // AddFileToLibrary has already copied its data into memory
                                    // streams.
                                    doc.Dispose();
                                }
                                break;
                            }
                        default:
                            throw new NotSupportedException(thumbInfo.Origin);
                    }
                    return resFile;
                }
            }
            catch { }
            return null;
        }

        // Returns the open document's root; the document port must be a DataAccessPort.
        private BCRootBase GetRootData()
        {
            DataAccessPort port = CDataAccessServiceProvider.Instance.DocumentPort as DataAccessPort;
            return port.DocumentRoot;
        }

        // Returns how many reference units one current unit spans. With Inch as reference and Feet
        // as current, it gives 30.48 / 2.54 = 12.
        public static double GetUnitConversionRate( UnitType referenceUnit, UnitType currentUnit )
        {
            return GetReferenceUnitRate(currentUnit) / GetReferenceUnitRate(referenceUnit);
        }

        // Returns how many centimeters one unit spans. The goto cases chain the steps, so their
        // order matters: Kilometer gives 1000 * 100 = 100000, Mile gives 5280 * 12 * 2.54 =
        // 160934.4, Foot gives 12 * 2.54 = 30.48, Inch gives 2.54, Meter 100 and Millimeter 0.1.
        // Any other unit, UnitType.Undefined included, falls to the default and yields 1, so it is
        // treated as one centimeter.
        private static double GetReferenceUnitRate( UnitType unit )
        {
            double rate = 1;
            switch ( unit )
            {
                case UnitType.Kilometer:
                    rate = 1000; // to M
                    goto case UnitType.Meter;
                case UnitType.Meter:
                    rate *= 100; // to Cm
                    break;
                case UnitType.Millimeter:
                    rate *= 0.1; // to Cm
                    break;
                case UnitType.Mile:
                    rate = MILE_TO_FEET; // to Ft
                    goto case UnitType.Feet;
                case UnitType.Feet:
                    rate *= FOOT_TO_INCH; // to Inch
                    goto case UnitType.Inch;
                case UnitType.Inch:
                    rate *= 2.54; // to Cm
                    break;
                default:
                    break;
            }
            return rate;
        }

        #endregion Static Methods
    }
}
