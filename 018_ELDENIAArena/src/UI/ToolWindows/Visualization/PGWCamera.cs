/*
 * Exposes a scene camera to the property grid, showing either the orthographic or the perspective
 * set of properties depending on the camera type. Getters scale raw camera data into display units
 * with GraphicResourceProvider.DisplayUnitConversionRate; setters validate, divide back to raw
 * units unless IgnoreDisplayUnitConversionRate is set, and register a do and an undo lambda with
 * History.DoAction. Each lambda first resolves the camera again through GetRootPath's
 * collection-index path and GetContextByRootPath, and only returns false if that lookup gives
 * null. Trackbar feedback for FOV goes through the same ActionFOV undo path as the FOV setter.
 */
using ELDENIA.ADK.UI;
using ELDENIA.ADK.UI.BusinessClasses;
using ELDENIA.ADK.UI.Registration;
using ELDENIA.ADK.UI.ToolWindows;
using ELDENIA.Arena.UI.Services.Visualization;
using ELDENIA.Arena.UI.Visualization;
using ELDENIA.Arena3D.Design;
using System;
using System.ComponentModel;

namespace ELDENIA.Arena.UI.ToolWindows.Visualization {
    [PGWResourceFile("ELDENIA.Arena.UI.Visualization.DataProperties.PGWCamera")]
    [PropertyWrapperClass("ELDENIA.Arena3D.Design.Camera")]
    public class PGWCamera : PGWEditorBase, ITrackbarEditorFeedback {

        public const string PROPERTY_FOV = "FOV";
        public const string PROPERTY_FAR = "Far";
        public const string PROPERTY_NEAR = "Near";
        public const string PROPERTY_TARGET_PERSPECTIVE = "Target";
        public const string PROPERTY_TARGET_ORTHO = "Target2D";
        public const string PROPERTY_WIDTH = "Width";

        /// <summary>
        /// Ortho cameras hide the perspective-only entries (far, near, FOV, locked, position and
        /// the 3D target); other types hide width and the 2D target. Rotation is hidden for both.
        /// </summary>
        public PGWCamera(ELDENIA.Arena.Logic.BCCamera bcObj, bool readOnly) : base(bcObj, readOnly) {
            if (this.Data.Type == CameraType.Ortho) {
                this.PropertyDescriptors[PROPERTY_FAR].HideFlag = true;
                this.PropertyDescriptors[PROPERTY_NEAR].HideFlag = true;
                this.PropertyDescriptors[PROPERTY_FOV].HideFlag = true;
                this.PropertyDescriptors[PROPERTY_LOCKED].HideFlag = true;
                this.PropertyDescriptors[PROPERTY_POSITION].HideFlag = true;
                this.PropertyDescriptors[PROPERTY_TARGET_PERSPECTIVE].HideFlag = true;
            } else {
                this.PropertyDescriptors[PROPERTY_WIDTH].HideFlag = true;
                this.PropertyDescriptors[PROPERTY_TARGET_ORTHO].HideFlag = true;
            }
            this.PropertyDescriptors[PROPERTY_ROTATION].HideFlag = true;
        }

        [Browsable(false)]
        public override string HelpTopic {
            get { return "Views.htm"; }
        }

        [Browsable(false)]
        public Camera Data {
            // Cast of the wrapped business object's data; every property below reads and writes
            // through it.
            get { return (Camera)this.m_BCBaseObject.UnderlyingData; }
        }

        /// <summary>
        /// Locates this camera's position in the owning scene's Cameras list by ID and builds the
        /// path for that index, e.g. the third camera gives "Camera" followed by "2". Returns null
        /// when no camera in the list has this ID.
        /// </summary>
        public override ActionHistoryPath GetRootPath() {
            Scene scene = (Scene)this.Data.Owner;
            Camera camera;
            string uID = this.Data.ID;
            for (int i = 0; i < scene.Cameras.Count; i++) {
                camera = scene.Cameras[i];
                if (uID == camera.ID) {
                    return GetRootPath(i);
                }
            }
            return null;
        }

        /// <summary>
        /// Two-step path: the fixed "Camera" segment, then the collection index as text. Undo
        /// lambdas store this path rather than an object reference.
        /// </summary>
        public static ActionHistoryPath GetRootPath(int collectionIndex) {
            ActionHistoryPath rootPath = new ActionHistoryPath("Camera");
            rootPath.SetNext(new ActionHistoryPath(collectionIndex.ToString()));
            return rootPath;
        }

        protected override string GetUniqueName(string baseName, int index) {
            Scene scene = (Scene)this.Data.Owner;
            return GetUniqueName(scene, this.Data, baseName, index);
        }

        /// <summary>
        /// Index 0 yields the bare base name, and any higher index is appended after a space. On a
        /// clash it recurses with index + 1, so with "View" and "View 1" taken, starting at 0
        /// returns "View 2".
        /// </summary>
        private static string GetUniqueName(Scene scene, Camera camera, string baseName, int index) {
            string name = index > 0 ? string.Format("{0} {1}", baseName, index) : baseName;
            if (!scene.IsCameraNameUnique(camera, name)) {
                index++;
                return GetUniqueName(scene, camera, baseName, index);
            } else {
                return name;
            }
        }

        public static string GetUniqueName(Scene scene, string baseName, int index) {
            // Overload for callers without a camera instance; null is passed as the camera to the
            // uniqueness check.
            return GetUniqueName(scene, null, baseName, index);
        }

        /// <summary>
        /// Turns newPosition into a target: it rotates XY by the negative Z rotation about
        /// Vector.Empty and adds the camera position. Because Position is in raw data units the sum
        /// is too, so the flag is raised to stop the Target setter dividing by the display rate,
        /// and finally lowers it again even when the setter throws. Errors are reported and give
        /// false.
        /// </summary>
        public bool ActionTargetElementChanged(Vector newPosition) {
            try {
                IgnoreDisplayUnitConversionRate = true;
                newPosition.RotateXYBy(-this.Data.Rotation.Z, Vector.Empty);
                this.Target = newPosition + this.Data.Position;
                return true;
            } catch (Exception thrownException) {
                CReports.ReportError(thrownException);
            } finally {
                IgnoreDisplayUnitConversionRate = false;
            }
            return false;
        }

        [TypeConverter(typeof(CustomDoubleConverter))]
        [CustomFormat("0.###")]
        [Category("Advance")]
        public double Far {
            get { return GraphicResourceProvider.DisplayUnitConversionRate * Data.Far; }
            set {
                // Written as !(value > 0) so NaN is rejected as well; both bounds apply to the
                // incoming value before any unit conversion.
                if (!(value > 0d)) {
                    throw new Exception("A positive number (greater than 0) is expected.");
                }
                if (!(value < 9999999d)) {
                    throw new Exception("A positive number (smaller than 9999999) is expected.");
                }
                // Read from the data before the change, so the stored undo value is in raw data
                // units, not display units.
                double oldVal = this.Data.Far;
                ActionHistoryPath path = this.GetRootPath();
                // The flag is read when this lambda runs, not when the setter is called; the undo
                // lambda writes oldVal back without conversion since it was taken from raw data.
                History.DoAction((ActionState s) => {
                    PGWCamera camera = (PGWCamera)this.GetContextByRootPath(path);
                    if (camera != null) {
                        Camera data = camera.Data;
                        data.Far = IgnoreDisplayUnitConversionRate ? value : value / GraphicResourceProvider.DisplayUnitConversionRate;
                        camera.OnPropertyChanged(new PropertyChangedArgs(PROPERTY_FAR));
                        return true;
                    }
                    return false;
                },
                (ActionState s) => {
                    PGWCamera camera = (PGWCamera)this.GetContextByRootPath(path);
                    if (camera != null) {
                        Camera data = camera.Data;
                        data.Far = oldVal;
                        camera.OnPropertyChanged(new PropertyChangedArgs(PROPERTY_FAR));
                        return true;
                    }
                    return false;
                });
            }
        }

        [TypeConverter(typeof(CustomDoubleConverter))]
        [Category("Advance")]
        [CustomFormat("0.###")]
        public double Near {
            get { return GraphicResourceProvider.DisplayUnitConversionRate * this.Data.Near; }
            set {
                // The minimum of 1 is in raw units, so it is scaled to display units unless the
                // flag says the value is already raw; with a rate of 100, a display value below
                // 100 is rejected.
                double minValue = 1d;
                if (!IgnoreDisplayUnitConversionRate) minValue *= GraphicResourceProvider.DisplayUnitConversionRate;
                if (!(value >= minValue)) {
                    throw new Exception(string.Format("A positive number (greater or equal to {0}) is expected.", minValue));
                }
                // Same do/undo shape as Far: the old raw value and the path are captured now, and
                // the conversion happens inside the do lambda.
                double oldVal = this.Data.Near;
                ActionHistoryPath path = this.GetRootPath();
                History.DoAction((ActionState s) => {
                    PGWCamera camera = (PGWCamera)this.GetContextByRootPath(path);
                    if (camera != null) {
                        Camera data = camera.Data;
                        data.Near = IgnoreDisplayUnitConversionRate ? value : value / GraphicResourceProvider.DisplayUnitConversionRate;
                        camera.OnPropertyChanged(new PropertyChangedArgs(PROPERTY_NEAR));
                        return true;
                    }
                    return false;
                },
                (ActionState s) => {
                    PGWCamera camera = (PGWCamera)this.GetContextByRootPath(path);
                    if (camera != null) {
                        Camera data = camera.Data;
                        data.Near = oldVal;
                        camera.OnPropertyChanged(new PropertyChangedArgs(PROPERTY_NEAR));
                        return true;
                    }
                    return false;
                });
            }
        }

        [Category("Basic")]
        public Vector Target {
            get { return GraphicResourceProvider.DisplayUnitConversionRate * this.Data.Target; }
            set {
                Vector oldVal = this.Data.Target;
                // Unlike the other setters, the flag is copied here, so the do lambda keeps the
                // setting from the time of the call even after ActionTargetElementChanged has
                // lowered the flag in its finally block.
                bool ignoreRate = IgnoreDisplayUnitConversionRate;
                ActionHistoryPath path = this.GetRootPath();
                History.DoAction((ActionState s) => {
                    PGWCamera camera = (PGWCamera)this.GetContextByRootPath(path);
                    if (camera != null) {
                        Camera data = camera.Data;
                        data.Target = ignoreRate ? value : value / GraphicResourceProvider.DisplayUnitConversionRate;
                        camera.OnPropertyChanged(new PropertyChangedArgs(PROPERTY_TARGET_PERSPECTIVE));
                        return true;
                    }
                    return false;
                },
                (ActionState s) => {
                    PGWCamera camera = (PGWCamera)this.GetContextByRootPath(path);
                    if (camera != null) {
                        Camera data = camera.Data;
                        data.Target = oldVal;
                        camera.OnPropertyChanged(new PropertyChangedArgs(PROPERTY_TARGET_PERSPECTIVE));
                        return true;
                    }
                    return false;
                });
            }
        }

        [Category("Basic")]
        public Vector2D Target2D {
            // Builds a Vector2D around the raw target and scales it with the Double * Vector2D
            // operator.
            get { return GraphicResourceProvider.DisplayUnitConversionRate * new Vector2D(this.Data.Target); }
            set {
                // Undo keeps the full raw target wrapped in a Vector2D, so its Z comes back
                // unchanged; when the do lambda converts, the divided value is built from X and Y
                // alone and carries Z 0.
                Vector2D oldVal = new Vector2D(this.Data.Target);
                ActionHistoryPath path = this.GetRootPath();
                History.DoAction((ActionState s) => {
                    PGWCamera camera = (PGWCamera)this.GetContextByRootPath(path);
                    if (camera != null) {
                        Camera data = camera.Data;
                        data.Target = (IgnoreDisplayUnitConversionRate ? value : value / GraphicResourceProvider.DisplayUnitConversionRate).ToVector();
                        camera.OnPropertyChanged(new PropertyChangedArgs(PROPERTY_TARGET_ORTHO));
                        return true;
                    }
                    return false;
                },
                (ActionState s) => {
                    PGWCamera camera = (PGWCamera)this.GetContextByRootPath(path);
                    if (camera != null) {
                        Camera data = camera.Data;
                        data.Target = oldVal.ToVector();
                        camera.OnPropertyChanged(new PropertyChangedArgs(PROPERTY_TARGET_ORTHO));
                        return true;
                    }
                    return false;
                });
            }
        }

        [Category("Advance")]
        [Editor(typeof(TrackbarEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [TrackbarEditorProperties(8, 110)]
        public int FOV {
            get { return (int)Data.FOV; }
            set {
                // Out-of-range input is clamped to the 8..110 range the trackbar uses instead of
                // throwing, e.g. 150 becomes 110 and 3 becomes 8; the current FOV is passed as the
                // undo value.
                if (value < 8) {
                    value = 8;
                } else if (value > 110) {
                    value = 110;
                }
                this.ActionFOV(value, this.FOV);
            }
        }

        /// <summary>
        /// Shared by the FOV setter and trackbar feedback; the caller supplies the undo value, and
        /// both lambdas resolve the camera by rootPath before writing.
        /// </summary>
        protected void ActionFOV(int value, int oldVal) {
            ActionHistoryPath rootPath = this.GetRootPath();
            History.DoAction((ActionState s) => {
                PGWCamera camera = (PGWCamera)this.GetContextByRootPath(rootPath);
                if (camera != null) {
                    Camera data = camera.Data;
                    data.FOV = value;
                    camera.OnPropertyChanged(new PropertyChangedArgs(PROPERTY_FOV));
                    return true;
                }
                return false;
            },
            (ActionState s) => {
                PGWCamera camera = (PGWCamera)this.GetContextByRootPath(rootPath);
                if (camera != null) {
                    Camera data = camera.Data;
                    data.FOV = oldVal;
                    camera.OnPropertyChanged(new PropertyChangedArgs(PROPERTY_FOV));
                    return true;
                }
                return false;
            });
        }

        [CustomFormat("0.###")]
        [Category("Basic")]
        [TypeConverter(typeof(CustomDoubleConverter))]
        public double Width {
            get { return GraphicResourceProvider.DisplayUnitConversionRate * this.Data.Width; }
            set {
                // Only a positive value is checked here, with no upper bound as with Far, and NaN
                // fails the check.
                if (!(value > 0d)) {
                    throw new Exception("A positive number (greater than 0) is expected.");
                }
                double oldVal = this.Data.Width;
                ActionHistoryPath path = this.GetRootPath();
                History.DoAction((ActionState s) => {
                    PGWCamera camera = (PGWCamera)this.GetContextByRootPath(path);
                    if (camera != null) {
                        Camera data = camera.Data;
                        // Raw width stored = display value / rate, e.g. 250 at a rate of 100
                        // stores 2.5, which the getter turns back into 250.
                        data.Width = IgnoreDisplayUnitConversionRate ? value : value / GraphicResourceProvider.DisplayUnitConversionRate;
                        camera.OnPropertyChanged(new PropertyChangedArgs(PROPERTY_WIDTH));
                        return true;
                    }
                    return false;
                },
                (ActionState s) => {
                    PGWCamera camera = (PGWCamera)this.GetContextByRootPath(path);
                    if (camera != null) {
                        Camera data = camera.Data;
                        data.Width = oldVal;
                        camera.OnPropertyChanged(new PropertyChangedArgs(PROPERTY_WIDTH));
                        return true;
                    }
                    return false;
                });
            }
        }

        /// <summary>
        /// Only the FOV descriptor with change type Changed is acted on; other properties and
        /// change types fall through. The originalValue supplied by the editor becomes the undo
        /// value rather than the current FOV.
        /// </summary>
        public void TrackbarEditorValueChanged(ITypeDescriptorContext context, object value, object originalValue, TrackbarEditorFeedbackValueChangeType changeType) {
            switch (context.PropertyDescriptor.Name) {
                case PROPERTY_FOV:
                    switch (changeType) {
                        case TrackbarEditorFeedbackValueChangeType.Changed:
                            this.ActionFOV((int)value, (int)originalValue);
                            break;
                    }
                    break;
            }
        }
    }
}
