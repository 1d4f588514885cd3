/*
 * Exposes the scene root's settings (background, measurement units, grid and automatic lights) to
 * a property grid, reading them from the underlying Scene and writing every edit as an undoable
 * action. Each setter captures the old value and the root path, then passes History.DoAction a
 * pair of do/undo lambdas. Both lambdas look up the Scene again through GetContextByRootPath,
 * write their value, and call OnPropertyChanged, which refreshes the grid and publishes a
 * DataAccess_ObjectModified state. The constructor hides or locks properties according to the
 * current scene: lights, texture-only background fields and display units. Trackbar drags come in
 * through TrackbarEditorValueChanged, which records one action at the start and previews
 * intermediate values directly.
 */
using System;
using System.Linq;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Design;
using System.Windows.Forms;
using System.IO;

using DataStoreCommon = ELDENIA.DataStore.Common;
using DataProperties = ELDENIA.Arena.UI.Visualization.DataProperties;
using ELDENIA.ADK.UI;
using ELDENIA.ADK.UI.BusinessClasses;
using ELDENIA.ADK.UI.Services;
using ELDENIA.ADK.UI.States;
using ELDENIA.ADK.UI.ToolWindows;
using ELDENIA.ADK.UI.Registration;
using ELDENIA.Arena.UI.Visualization;
using ELDENIA.Arena.UI.Visualization.Dialogs;
using ELDENIA.Arena.UI.Services.Visualization;
using ELDENIA.Arena3D.Design;
using ELDENIA.Arena.UI.Dialogs.Visualization;

namespace ELDENIA.Arena.UI.ToolWindows.Visualization
{
  [PGWResourceFile("ELDENIA.Arena.UI.Visualization.DataProperties.PGWSceneRoot")]
  [PropertyWrapperClass("ELDENIA.Arena.Logic.VDCSceneRoot")]
  public class PGWSceneRoot : PGWBase, IActionHistoryContext, ITrackbarEditorFeedback
  {
    /// <summary>
    /// Property names double as keys into PropertyDescriptors and as the name carried by
    /// PropertyChangedArgs. Each value equals the name of the property it refers to, which
    /// TrackbarEditorValueChanged relies on when it switches on the descriptor name.
    /// </summary>
    public const String PROPERTY_BRIGHTNESS                  = "Brightness";
    public const String PROPERTY_CONTRAST                    = "Contrast";
    public const String PROPERTY_LIGHT_THEME                 = "LightTheme";
    public const String PROPERTY_AMBIENT_BRIGHTNESS          = "AmbientBrightness";
    public const String PROPERTY_DIFFUSE_BRIGHTNESS          = "DiffuseBrightness";
    public const String PROPERTY_SPECULAR_BRIGHTNESS         = "SpecularBrightness";

    /// <summary>
    /// Background fields; the first three are shown only for a user texture background, see
    /// EnableBackSettings.
    /// </summary>
    public const String PROPERTY_BACK_FILE_IMAGE              = "BackImageFile"; 
    public const String PROPERTY_BACK_SPHERE_PERCENT	      = "BackSpherePercent"; 
    public const String PROPERTY_BACK_TEXTURE_PERCENT	      = "BackTexturePercent"; 
    public const String PROPERTY_BACK_COLOR		          = "BackColor"; 
    public const String PROPERTY_BACK_TYPE		          = "BackType"; 

    /// <summary>
    /// DisplayUnits is made read-only whenever the base unit is Undefined.
    /// </summary>
    public const String PROPERTY_BASE_UNITS                 = "BaseUnits";
    public const String PROPERTY_DISPLAY_UNITS              = "DisplayUnits";
    
    /// <summary>
    /// The two line-colour names map to Scene.GridMajorColor and Scene.GridColor, not to same-named
    /// scene members.
    /// </summary>
    public const String PROPERTY_GRID_MAJOR_SPACING         = "GridMajorSpacing";
    public const String PROPERTY_GRID_SIZE                  = "GridSize";
    public const String PROPERTY_GRID_MAJOR_LINE_COLOR      = "MajorGridLineColor";
    public const String PROPERTY_GRID_MINOR_LINE_COLOR      = "MinorGridLineColor";

    /// <summary>
    /// The business object passed to the constructor; History and IsHistoryEnabled forward to it,
    /// so all undo actions of this wrapper land in its history.
    /// </summary>
    protected IActionHistoryContext m_historyContext;


    /// <summary>
    /// The constructor sets the initial visibility of properties from the scene state. That state
    /// has to be read after base construction, because Data goes through m_BCBaseObject.
    /// </summary>
    public PGWSceneRoot( Logic.BCSceneRoot bcObj, bool readOnly  )
      : base( bcObj, readOnly )
    {
      // A null business object throws here, before any property descriptor is touched.
      if( bcObj != null ) {
        m_historyContext = bcObj;
      } else {
        throw new System.NullReferenceException( "doesn't implement 'IActionHistoryContext' interface" );
      }

      // Without an AutomaticLights object, the six light properties are hidden; their getters
      // would otherwise dereference null.
      if( this.Data.AutomaticLights == null ) {
        EnableAutomaticLightProperties( false );
      }

      // Brings the visibility of the texture fields in line with the background type the scene was
      // loaded with.
      EnableBackSettings( this.Data.BackType );

      // Display units mean nothing until a base unit exists, so the field stays locked; BaseUnits
      // toggles this flag again when it changes the unit.
      if( this.Data.BaseUnit == UnitType.Undefined )
        this.PropertyDescriptors[ PROPERTY_DISPLAY_UNITS ].ReadOnlyFlag = true;
    }


    /// <summary>
    /// The Scene behind the business object, reached through its VDCSceneRoot data; every getter
    /// and direct Set* method reads or writes through this.
    /// </summary>
    protected Scene Data
    {
      get { return ((Logic.VDCSceneRoot)m_BCBaseObject.UnderlyingData).RelatedDataObject; }
    }

    /// <summary>
    /// Hidden from the grid and returns null instead of the wrapped business object.
    /// </summary>
    [Browsable( false )]
    public override BCBase DataObject
    {
      get
      {
        return null;
      }
    }


    /// <summary>
    /// Runs after every do or undo step: it refreshes the grid first, then broadcasts which
    /// property changed, together with the modification type, through the state service, so that
    /// other views can react.
    /// </summary>
    protected override void OnPropertyChanged( PropertyChangedArgs args )
    {
      OnRefreshContent();

      // The modified object reported is the business object, not the Scene, and ChangedProperty
      // carries one of the PROPERTY_* names.
      DataAccess_ObjectModified objectModifiedData =
        new DataAccess_ObjectModified( m_BCBaseObject, args.ModificationType );
      objectModifiedData.ChangedProperty = args.PropertyName;
      CStateServiceProvider.Instance.SetState( objectModifiedData );
    }

    /// <summary>
    /// Descriptor-based change notifications are ignored; this wrapper reports changes only through
    /// the PropertyChangedArgs overload.
    /// </summary>
    protected override void OnPropertyChanged( PropertyDescriptor propertyDescriptor,
      PropertyDescriptor parentPropertyDescriptor )
    {
    }

    /// <summary>
    /// Shows or hides all six light properties together. In this class it is only called with
    /// false, from the constructor.
    /// </summary>
    private void EnableAutomaticLightProperties( bool value )
    {
      this.PropertyDescriptors[ PROPERTY_BRIGHTNESS ].HideFlag = !value;
      this.PropertyDescriptors[ PROPERTY_CONTRAST ].HideFlag = !value;
      this.PropertyDescriptors[ PROPERTY_LIGHT_THEME ].HideFlag = !value;
      this.PropertyDescriptors[ PROPERTY_AMBIENT_BRIGHTNESS ].HideFlag = !value;
      this.PropertyDescriptors[ PROPERTY_DIFFUSE_BRIGHTNESS ].HideFlag = !value;
      this.PropertyDescriptors[ PROPERTY_SPECULAR_BRIGHTNESS ].HideFlag = !value;
    }


    /// <summary>
    /// Only UserTexture shows the image file, sphere percent and texture percent fields; None,
    /// Gradient and UserColor hide them. Any other BackType value leaves the flags as they were.
    /// BackColor and BackType themselves stay visible in every case.
    /// </summary>
    private void EnableBackSettings( BackType backType )
    {
      switch( backType )
      {
        case BackType.None:
        case BackType.Gradient:
        case BackType.UserColor:
          this.PropertyDescriptors[ PROPERTY_BACK_FILE_IMAGE ].HideFlag = true;
          this.PropertyDescriptors[ PROPERTY_BACK_SPHERE_PERCENT ].HideFlag = true;
          this.PropertyDescriptors[ PROPERTY_BACK_TEXTURE_PERCENT ].HideFlag = true;
          break;

        case BackType.UserTexture:
          this.PropertyDescriptors[ PROPERTY_BACK_FILE_IMAGE ].HideFlag = false;
          this.PropertyDescriptors[ PROPERTY_BACK_SPHERE_PERCENT ].HideFlag = false;
          this.PropertyDescriptors[ PROPERTY_BACK_TEXTURE_PERCENT ].HideFlag = false;
          break;
      }
    }



    /// <summary>
    /// The grid shows an integer 0–100, while the scene stores a fraction.
    /// </summary>
    [Category( "Background" )]
    [Editor( typeof( TrackbarEditor ), typeof( UITypeEditor ) )]
    [TrackbarEditorProperties( 0, 100 )]
    public Int32 BackTexturePercent
    {
      get
      {
        // The fraction is scaled and truncated: 0.357 gives 35.7, which becomes 35.
        return (Int32)( Data.BackTexturePercent * 100 );
      }
      set
      {
        ActionBackTexturePercent( value, BackTexturePercent );
      }
    }

    /// <summary>
    /// Records an undoable texture-percent change. It is also called directly at the start of a
    /// trackbar drag, which explains the explicit oldValue parameter.
    /// </summary>
    protected void ActionBackTexturePercent( int value, int oldValue )
    {
      // Values outside 0–100 are rejected before any history entry is created.
      if( value < 0 || value > 100 )
        throw new ArgumentOutOfRangeException( DataProperties.PGWSceneRoot.BackTexturePercent, "Value must range from 0 to 100." );

      // Converts back to the stored fraction: 35 becomes 0.35.
      double oldVal = oldValue / 100f;
      double newVal = value / 100f;

      // The path is taken once and captured, so undo and redo resolve the same root object later.
      ActionHistoryPath path = GetRootPath();

      // The first lambda applies the value and the second restores it. Both return true, so the
      // action counts as having succeeded.
      History.DoAction( s =>
        {
          Scene scene = (Scene)GetContextByRootPath( path );
          scene.BackTexturePercent = newVal;
          OnPropertyChanged( new PropertyChangedArgs( PROPERTY_BACK_TEXTURE_PERCENT ) );
          return true;
        },
        s =>
        {
          Scene scene = (Scene)GetContextByRootPath( path );
          scene.BackTexturePercent = oldVal;
          OnPropertyChanged( new PropertyChangedArgs( PROPERTY_BACK_TEXTURE_PERCENT ) );
          return true;
        }
        );
    }


    /// <summary>
    /// Same 0–100 grid range as BackTexturePercent, but with a different scale factor.
    /// </summary>
    [Category( "Background" )]
    [Editor( typeof( TrackbarEditor ), typeof( UITypeEditor ) )]
    [TrackbarEditorProperties( 0, 100 )]
    public Int32 BackSpherePercent
    {
      get
      {
        // Stored values span 0–2: a stored 1.2 shows as 60 and 2.0 shows as 100.
        return (Int32)( Data.BackHalfSpherePercent * 50 );
      }
      set
      {
        ActionBackSpherePercent( value, BackSpherePercent );
      }
    }

    protected void ActionBackSpherePercent( int value, int oldValue )
    {
      if( value < 0 || value > 100 )
        throw new ArgumentOutOfRangeException( DataProperties.PGWSceneRoot.BackSpherePercent, "Value must range from 0 to 100." );

      // The inverse scaling: slider 100 gives 2.0, and 25 gives 0.5.
      double oldVal = oldValue / 50f;
      double newVal = value / 50f;

      ActionHistoryPath path = GetRootPath();

      History.DoAction( s =>
      {
        Scene scene = (Scene)GetContextByRootPath( path );
        scene.BackHalfSpherePercent = newVal;
        OnPropertyChanged( new PropertyChangedArgs( PROPERTY_BACK_SPHERE_PERCENT ) );
        return true;
      },
        s =>
        {
          Scene scene = (Scene)GetContextByRootPath( path );
          scene.BackHalfSpherePercent = oldVal;
          OnPropertyChanged( new PropertyChangedArgs( PROPERTY_BACK_SPHERE_PERCENT ) );
          return true;
        }
        );
    }


    /// <summary>
    /// Changing the type also switches the texture fields' visibility in both the do and the undo
    /// step.
    /// </summary>
    [Category( "Background" )]
    [TypeConverter( typeof( CustomEnumConverter ) )]
    [TypeConverterResource( "ELDENIA.Arena.UI.Visualization.DataProperties.BackTypeEnumValues",
      typeof( PGWSceneRoot ) )]
    public BackType BackType
    {
      get
      {
        return Data.BackType;
      }
      set
      {
        // The colour is captured because switching away from None may change the stored BackColor
        // outside this setter; undo puts it back.
        BackType oldVal = Data.BackType;
        int oldColor = Data.BackColor;

        ActionHistoryPath path = GetRootPath();

        History.DoAction( s =>
          {
            Scene scene = (Scene)GetContextByRootPath( path );
            scene.BackType = value;
            // Visibility is updated before OnPropertyChanged, so the refreshed grid already shows
            // or hides the texture fields.
            EnableBackSettings( value );
            OnPropertyChanged( new PropertyChangedArgs( PROPERTY_BACK_TYPE ) );
            return true;
          },
          s =>
          {
            Scene scene = (Scene)GetContextByRootPath( path );

            // The colour is restored only when undoing back to None from some other type; all
            // other undo paths keep the current colour.
            if ( oldVal == BackType.None && scene.BackType != BackType.None ) {
              scene.BackColor = oldColor;
            }

            scene.BackType = oldVal;
            EnableBackSettings( oldVal );
            OnPropertyChanged( new PropertyChangedArgs( PROPERTY_BACK_TYPE ) );
            return true;
          }
          );
      }
    }


    /// <summary>
    /// Stored as a 32-bit ARGB integer; ToArgb and FromArgb convert in each direction.
    /// </summary>
    [Category( "Background" )]
    public Color BackColor
    {
      get
      {
        return Color.FromArgb( Data.BackColor );
      }
      set
      {
        int oldVal = Data.BackColor;

        ActionHistoryPath path = GetRootPath();

        History.DoAction( s =>
        {
          Scene scene = (Scene)GetContextByRootPath( path );
          scene.BackColor = value.ToArgb();
          OnPropertyChanged( new PropertyChangedArgs( PROPERTY_BACK_COLOR ) );
          return true;
        },
          s =>
          {
            Scene scene = (Scene)GetContextByRootPath( path );
            scene.BackColor = oldVal;
            OnPropertyChanged( new PropertyChangedArgs( PROPERTY_BACK_COLOR ) );
            return true;
          }
          );
      }
    }

    // NOTE: The <Browse library...> option is meant to open and resource library for the caller
    // located in a different directory then the active scene and thus the active instance library
    // Typically, a library contains all the resources associated with the visualization model.

    [Category( "Background" )]
    [LibraryFileConverterParameters(
      ELDENIA.Arena3D.Design.ResourceType.Bitmap, true, ".png", ".bmp", ".jpg", ".jpeg" )]
    [TypeConverter( typeof( LibraryFileConverter ) )]

    public String BackImageFile
    {
      // Shows the texture's name. The do and undo steps work with the resource ID instead.
      get
      {
        return Data.BackTexture == null ? null : Data.BackTexture.Name;
      }
      set
      {
        // Stays null unless a resource is resolved below; a null ID at the end clears the
        // background texture.
        string newResFileID = null;

        // Three inputs are handled: this sentinel opens a file picker, "<Browse library...>" opens
        // the library browser, and any other text is treated as a resource name in the scene's
        // library.
        if( value == "<Browse folders...>" )
        {
          TwoDimensionalImageFileNameEditor editor = new TwoDimensionalImageFileNameEditor();
          HistorySnapshotUITypeEditor.EditValueProvider snapshotProvider = new HistorySnapshotUITypeEditor.EditValueProvider( PROPERTY_BACK_FILE_IMAGE );

          // The provider serves as both context and service provider for the editor, so the edit
          // runs against the file-image property.
          object result = editor.EditValue( snapshotProvider, snapshotProvider, /*unused*/ null );

          // A null result means the picker was dismissed, and nothing changes.
          if( result == null )
            return;

          value = result as String;

          // An empty path clears the texture.
          if(String.IsNullOrEmpty(value))
          {
            newResFileID = null;
          }
          else
          {
            // The file has to exist and its lower-cased extension has to be in
            // BITMAP_EXTENSIONS_SUPPORTED; otherwise an exception goes back to the grid and no
            // action is recorded.
            FileInfo sourcefile = new FileInfo( value );
            if ( !sourcefile.Exists ) {
              throw new Exception( String.Format( "Source file '{0}' doesn't exist.", value ) );
            }

            string fileExtesion = sourcefile.Extension.ToLower();

            if ( !GraphicResourceProvider.BITMAP_EXTENSIONS_SUPPORTED.Any<string>( s => (fileExtesion == s) ) ) {
              throw new Exception( 
                String.Format( "The source file type '{0}' isn't supported graphic format.", fileExtesion ) );
            }

            // The file is added to the library first, and only its ID is kept for the do step.
            ELDENIA.Arena3D.Design.ResourceFile toBackTexture = GraphicResourceProvider.Instance.AddFileToLibrary( value );
            newResFileID = toBackTexture.ID;
          }

        }
        else if( value == "<Browse library...>" )
        {
          // The dialog is disposed on both the OK and the cancel path below.
          LibraryBrowserDialog libraryBrowserDlg =
            new LibraryBrowserDialog( ELDENIA.Arena3D.Design.ResourceType.Bitmap );

          if( libraryBrowserDlg.ShowDialog() == DialogResult.OK )
          {
            // The selected name is kept in value for the library lookup in the else branch.
            value = libraryBrowserDlg.SelectedItem.Name;

            // A LibraryResource item is added to the current library to get an ID; any other item
            // is looked up by name.
            var resourceFile = libraryBrowserDlg.SelectedItem.Data as LibraryResource;

            // If the selected item is a new file from the library, copy the file to
            // current library (and thereby create new lib resource item in the library)

            if( resourceFile != null )
            {
              ELDENIA.Arena3D.Design.ResourceFile toBackTexture =
                GraphicResourceProvider.Instance.AddFileToLibrary( resourceFile );

              newResFileID = toBackTexture.ID;
            }
            else
            {
              // A name that is not found leaves newResFileID null, which clears the texture.
              ELDENIA.Arena3D.Design.ResourceFile texture =
                ((ELDENIA.Arena3D.Design.Visualization)Data.Root).Library.GraphicResources.GetByName( value );

              if( texture != null )
                newResFileID = texture.ID;
            }
            libraryBrowserDlg.Dispose();
          }
          else
          {
            libraryBrowserDlg.Dispose();
            return;
          }

        }
        else
        {
          // Typed or listed names are looked up in the scene's library; an unknown name likewise
          // results in clearing the texture.
          ELDENIA.Arena3D.Design.ResourceFile texture =
            ((ELDENIA.Arena3D.Design.Visualization)Data.Root).Library.GraphicResources.GetByName( value );

          if( texture != null )
            newResFileID = texture.ID;
        }


        // The old texture is remembered by ID, so undo can find it again in the library.
        string oldResFileID = Data.BackTexture == null ? null : Data.BackTexture.ID;

        ActionHistoryPath path = GetRootPath();

        // The do step fails (returns false) when the ID cannot be found in the owner's library.
        History.DoAction( s =>
        {
          Scene scene = (Scene)GetContextByRootPath( path );

          // A null ID removes the texture instead of looking anything up.
          if( newResFileID == null ) {
            scene.BackTexture = null;
          } else {
            var oldLibrary = ((ELDENIA.Arena3D.Design.Visualization)scene.Owner).Library;
            ELDENIA.Arena3D.Design.ResourceFile newTexture = null;
            // A missing ID makes the indexer lookup fail, which the empty catch turns into a null
            // texture.
            try {
              newTexture = oldLibrary.GraphicResources[ newResFileID ];
            } catch { }

            // The texture may not be in the library, if it has not been added yet
            if( newTexture != null ) {
              scene.BackTexture = newTexture;
            } else {
              // Returning false reports the action as failed, and no change notification is sent.
              return false;
            }
          }

          OnPropertyChanged( new PropertyChangedArgs( PROPERTY_BACK_FILE_IMAGE ) );
          return true;
        },
          s =>
          {
            // The undo step mirrors the do step, using the captured old ID.
            Scene scene = (Scene)GetContextByRootPath( path );

            if( oldResFileID == null ) {
              scene.BackTexture = null;
            } else {
              // Here the library is reached through scene.Owner directly, as in the do step.
              var oldLibrary = ((ELDENIA.Arena3D.Design.Visualization)scene.Owner).Library;
              ELDENIA.Arena3D.Design.ResourceFile oldTexture = null;
              try {
                oldTexture = oldLibrary.GraphicResources[ oldResFileID ];
              } catch { }

              // If the old texture has since left the library, undo reports failure and leaves the
              // current texture in place.
              if( oldTexture != null ) {
                scene.BackTexture = oldTexture;
              } else {
                return false;
              }
            }

            OnPropertyChanged( new PropertyChangedArgs( PROPERTY_BACK_FILE_IMAGE ) );
            return true;
          }
          );
      }
    }


    /// <summary>
    /// Changing the base unit either records an undoable unit switch or, when re-scaling is chosen,
    /// re-scales all scene objects and clears the history.
    /// </summary>
    [Category( "Measurement" )]
    [TypeConverter( typeof( CustomEnumConverter ) )]
    [TypeConverterItems( UnitType.Undefined, UnitType.Millimeter, UnitType.Centimeter,
      UnitType.Meter, UnitType.Inch, UnitType.Feet )]
    [TypeConverterResource( "ELDENIA.Arena.UI.Visualization.BusinessClasses.SceneUnitTypeEnumValues", typeof( PGWScene ) )]

    public UnitType BaseUnits
    {
      get
      {
        return Data.BaseUnit;
      }
      set
      {
        // The dialog's checkbox state comes back in this flag: when it is set, the re-scale path
        // runs.
        bool cancel = false;

        // The dialog appears only when the scene already has a unit and the new one is defined.
        // Setting the first unit, or going back to Undefined, skips it, leaves the flag false and
        // records a normal action.
        if( value != UnitType.Undefined && Data.BaseUnit != UnitType.Undefined )
        {
          // All this hoopla is not required if no previous scene entities were not added
          // (The Scene.BaseUnit default value is UnitType.Undefined)
          var infoString =
            "Changing the 3D Engine Units can be performed" +
            " with or without (recommended) re-scaling existing scene objects. The" +
            " re-scale operation cannot be undone. Specify the re-scale option and then" +
            " press OK or press Cancel to abort conversion.";

          DialogResult result = InfoFormWithCheckBox.ReportInfo( infoString,
            "Re-scale all user defined scene objects", InfoFormButtons.bOkCancel,
            ReportIcon.Question, ref cancel );

          // Cancel aborts before history or scene data are touched.
          if( result == DialogResult.Cancel )
            return;
        }


        // Re-scaling cannot be undone, so any earlier actions in the history are dropped first.
        if( cancel ) {
          History.Clear();
        }


        // Without re-scaling, only the unit labels change, and the change can be undone.
        if( !cancel ) {  // perform as an action, otherwise perform simple
          UnitType oldVal = BaseUnits;

          ActionHistoryPath path = GetRootPath();

          History.DoAction( s =>
            {
              Scene scene = (Scene)GetContextByRootPath( path );

              // Base and display units are set to the same value, so the display conversion rate
              // is 1.
              GraphicResourceProvider.DisplayUnitConversionRate = 1.0d;

              scene.BaseUnit = value;
              scene.DisplayUnit = value;

              // Follows the constructor's rule: display units are locked only while the base unit
              // is Undefined.
              this.PropertyDescriptors[ PROPERTY_DISPLAY_UNITS ].ReadOnlyFlag = ( value == UnitType.Undefined );

              // The wait cursor and busy status are restored in finally, even if the mesh update
              // throws.
              try {
                StatusBarServiceProvider.Instance.BeginBusyStatus();
                CServiceManager.Instance.Parent.Cursor = System.Windows.Forms.Cursors.WaitCursor;

                // Mesh scale, the status bar and the grid refresh all run inside the progress
                // label.
                CProgress.ShowLabel( ( p ) =>
                {
                  p.Label = "Updating unit info...";

                  GraphicResourceProvider.UpdateApplicationMeshesScale();
                  Vis3dServiceProvider.Instance.UpdateEditorStatusBarPanel();

                  OnPropertyChanged( new PropertyChangedArgs( PROPERTY_DISPLAY_UNITS ) );
                } );
              } finally {
                CServiceManager.Instance.Parent.Cursor = System.Windows.Forms.Cursors.Default;
                StatusBarServiceProvider.Instance.EndBusyStatus();
              }

              return true;
            },
            s =>
            {
              Scene scene = (Scene)GetContextByRootPath( path );

              // The undo step repeats the same steps with the previous unit.
              GraphicResourceProvider.DisplayUnitConversionRate = 1.0d;

              scene.BaseUnit = oldVal;
              scene.DisplayUnit = oldVal;

              this.PropertyDescriptors[ PROPERTY_DISPLAY_UNITS ].ReadOnlyFlag = ( oldVal == UnitType.Undefined );

              try {
                StatusBarServiceProvider.Instance.BeginBusyStatus();
                CServiceManager.Instance.Parent.Cursor = System.Windows.Forms.Cursors.WaitCursor;

                CProgress.ShowLabel( ( p ) =>
                {
                  p.Label = "Updating unit info...";

                  GraphicResourceProvider.UpdateApplicationMeshesScale();
                  Vis3dServiceProvider.Instance.UpdateEditorStatusBarPanel();

                  OnPropertyChanged( new PropertyChangedArgs( PROPERTY_DISPLAY_UNITS ) );
                } );
              } finally {
                CServiceManager.Instance.Parent.Cursor = System.Windows.Forms.Cursors.Default;
                StatusBarServiceProvider.Instance.EndBusyStatus();
              }

              return true;
            }
          );
        }
        else {
          // Show progress info and clear document history
          double conversionRate = GraphicResourceProvider.GetUnitConversionRate( value, this.Data.BaseUnit );

          try {
            StatusBarServiceProvider.Instance.BeginBusyStatus();
            CServiceManager.Instance.Parent.Cursor = System.Windows.Forms.Cursors.WaitCursor;

            CProgress.ShowLabel( ( p ) =>
            {
              p.Label = "Re-scaling scene objects...";

              Logic.BCSceneRoot sceneBC = (Logic.BCSceneRoot)m_BCBaseObject;

              // Object geometry is scaled by the conversion rate, for example by 10 when going
              // from centimetres to millimetres, if GetUnitConversionRate returns that factor.
              sceneBC.RescaleAllSceneObjects( conversionRate );

              GraphicResourceProvider.DisplayUnitConversionRate = 1.0d;
              GraphicResourceProvider.UpdateApplicationMeshesScale();
              // These writes go straight to the scene, with no action recorded, since the history
              // was just cleared.
              Data.BaseUnit = value;
              Data.DisplayUnit = value;

              Vis3dServiceProvider.Instance.UpdateEditorStatusBarPanel();

              OnPropertyChanged( new PropertyChangedArgs( PROPERTY_BASE_UNITS ) );
            } );

            // Set document dirty to enable the user to save the changes (consider the case for when
            // user specifies cancel button).

            CDataAccessServiceProvider.Instance.DocumentPort.SetDocumentDirty();
          } finally {
            CServiceManager.Instance.Parent.Cursor = System.Windows.Forms.Cursors.Default;
            StatusBarServiceProvider.Instance.EndBusyStatus();
          }
        }

      }
    }

    /// <summary>
    /// Undefined cannot be chosen here, because the display unit has to be a real unit.
    /// </summary>
    [Category( "Measurement" )]
    [TypeConverter( typeof( CustomEnumConverter ) )]
    // the default is undefined
    [TypeConverterItems( UnitType.Millimeter, UnitType.Centimeter,
      UnitType.Meter, UnitType.Inch, UnitType.Feet )]
    [TypeConverterResource( "ELDENIA.Arena.UI.Visualization.BusinessClasses.SceneUnitTypeEnumValues", typeof( PGWScene ) )]
    public UnitType DisplayUnits
    {
      get
      {
        return Data.DisplayUnit;
      }
      set
      {
        UnitType oldVal = DisplayUnits;

        ActionHistoryPath path = GetRootPath();

        History.DoAction( s =>
        {
          Scene scene = (Scene)GetContextByRootPath( path );

          // The display rate converts from the base unit to the chosen display unit, and the
          // meshes are re-scaled with it.
          GraphicResourceProvider.DisplayUnitConversionRate =
            GraphicResourceProvider.GetUnitConversionRate( value, scene.BaseUnit );

          scene.DisplayUnit = value;

          try {
            StatusBarServiceProvider.Instance.BeginBusyStatus();
            CServiceManager.Instance.Parent.Cursor = System.Windows.Forms.Cursors.WaitCursor;

            GraphicResourceProvider.UpdateApplicationMeshesScale();

            Vis3dServiceProvider.Instance.UpdateEditorStatusBarPanel();

            OnPropertyChanged( new PropertyChangedArgs( PROPERTY_DISPLAY_UNITS ) );
          } finally {
            CServiceManager.Instance.Parent.Cursor = System.Windows.Forms.Cursors.Default;
            StatusBarServiceProvider.Instance.EndBusyStatus();
          }

          return true;
        },
          s =>
          {
            Scene scene = (Scene)GetContextByRootPath( path );

            GraphicResourceProvider.DisplayUnitConversionRate =
              GraphicResourceProvider.GetUnitConversionRate( oldVal, scene.BaseUnit );

            // Undo recomputes the rate for the old display unit instead of storing a previous
            // rate.
            scene.DisplayUnit = oldVal;
            try {
              StatusBarServiceProvider.Instance.BeginBusyStatus();
              CServiceManager.Instance.Parent.Cursor = System.Windows.Forms.Cursors.WaitCursor;

              GraphicResourceProvider.UpdateApplicationMeshesScale();

              Vis3dServiceProvider.Instance.UpdateEditorStatusBarPanel();

              OnPropertyChanged( new PropertyChangedArgs( PROPERTY_DISPLAY_UNITS ) );
            } finally {
              CServiceManager.Instance.Parent.Cursor = System.Windows.Forms.Cursors.Default;
              StatusBarServiceProvider.Instance.EndBusyStatus();
            }

            return true;
          }
          );
      }
    }


    /// <summary>
    /// Values below 1 are rejected: 0 throws, 1 is accepted.
    /// </summary>
    [Category( "Grid" )]
    public int GridSize
    {
      get
      {
        return Data.GridSize;
      }
      set
      {
        if( value < 1 )
          throw new Exception( "A number greater than 1 is expected" );

        int oldVal = GridSize;

        ActionHistoryPath path = GetRootPath();

        History.DoAction( s =>
        {
          Scene scene = (Scene)GetContextByRootPath( path );
          scene.GridSize = value;

          try {
            StatusBarServiceProvider.Instance.BeginBusyStatus();
            CServiceManager.Instance.Parent.Cursor = System.Windows.Forms.Cursors.WaitCursor;

            // The mesh scale update follows the grid size change in both the do and the undo step.
            GraphicResourceProvider.UpdateApplicationMeshesScale();

            OnPropertyChanged( new PropertyChangedArgs( PROPERTY_GRID_SIZE ) );
          } finally {
            CServiceManager.Instance.Parent.Cursor = System.Windows.Forms.Cursors.Default;
            StatusBarServiceProvider.Instance.EndBusyStatus();
          }

          return true;
        },
          s =>
          {
            Scene scene = (Scene)GetContextByRootPath( path );
            scene.GridSize = oldVal;

            try {
              StatusBarServiceProvider.Instance.BeginBusyStatus();
              CServiceManager.Instance.Parent.Cursor = System.Windows.Forms.Cursors.WaitCursor;

              GraphicResourceProvider.UpdateApplicationMeshesScale();

              OnPropertyChanged( new PropertyChangedArgs( PROPERTY_GRID_SIZE ) );
            } finally {
              CServiceManager.Instance.Parent.Cursor = System.Windows.Forms.Cursors.Default;
              StatusBarServiceProvider.Instance.EndBusyStatus();
            }

            return true;
          }
          );
      }
    }


    /// <summary>
    /// Same lower bound as GridSize. Unlike GridSize, it changes no mesh scale and shows no busy
    /// cursor.
    /// </summary>
    [Category( "Grid" )]
    public int GridMajorSpacing
    {
      get
      {
        return Data.GridMajorSpacing;
      }
      set
      {
        if( value < 1 )
          throw new Exception( "A number greater than 1 is expected" );

        int oldVal = Data.GridMajorSpacing;

        ActionHistoryPath path = GetRootPath();

        History.DoAction( s =>
        {
          Scene scene = (Scene)GetContextByRootPath( path );
          scene.GridMajorSpacing = value;
          OnPropertyChanged( new PropertyChangedArgs( PROPERTY_GRID_MAJOR_SPACING ) );
          return true;
        },
          s =>
          {
            Scene scene = (Scene)GetContextByRootPath( path );
            scene.GridMajorSpacing = oldVal;
            OnPropertyChanged( new PropertyChangedArgs( PROPERTY_GRID_MAJOR_SPACING ) );
            return true;
          }
          );
      }
    }



    /// <summary>
    /// Grid major lines are stored as ARGB in Scene.GridMajorColor.
    /// </summary>
    [Category( "Grid" )]
    public Color MajorGridLineColor
    {
      get
      {
        return Color.FromArgb( Data.GridMajorColor );
      }
      set
      {
        int oldVal = Data.GridMajorColor;

        ActionHistoryPath path = GetRootPath();

        History.DoAction(
          s =>
          {
            Scene scene = (Scene)GetContextByRootPath( path );
            scene.GridMajorColor = value.ToArgb();
            OnPropertyChanged( new PropertyChangedArgs( PROPERTY_GRID_MAJOR_LINE_COLOR ) );
            return true;
          },
          s =>
          {
            Scene scene = (Scene)GetContextByRootPath( path );
            scene.GridMajorColor = oldVal;
            OnPropertyChanged( new PropertyChangedArgs( PROPERTY_GRID_MAJOR_LINE_COLOR ) );
            return true;
          }
          );
      }
    }


    /// <summary>
    /// Minor lines are stored in Scene.GridColor.
    /// </summary>
    [Category( "Grid" )]
    public Color MinorGridLineColor
    {
      get
      {
        return Color.FromArgb( Data.GridColor );
      }
      set
      {
        int oldVal = Data.GridColor;

        ActionHistoryPath path = GetRootPath();

        History.DoAction(
          s =>
          {
            Scene scene = (Scene)GetContextByRootPath( path );
            scene.GridColor = value.ToArgb();
            OnPropertyChanged( new PropertyChangedArgs( PROPERTY_GRID_MINOR_LINE_COLOR ) );
            return true;
          },
          s =>
          {
            Scene scene = (Scene)GetContextByRootPath( path );
            scene.GridColor = oldVal;
            OnPropertyChanged( new PropertyChangedArgs( PROPERTY_GRID_MINOR_LINE_COLOR ) );
            return true;
          }
          );
      }
    }


    /// <summary>
    /// Requires AutomaticLights; the constructor hides this property when AutomaticLights is null.
    /// </summary>
    [Category( "Lights" )]
    [TypeConverter( typeof( CustomEnumConverter ) )]
    [TypeConverterResource( "ELDENIA.Arena.UI.Visualization.DataProperties.LightThemeEnumValues",
      typeof( PGWSceneRoot ) )]
    public LightTheme LightTheme
    {
      get
      {
        return Data.AutomaticLights.LightTheme;
      }
      set
      {
        LightTheme oldVal = LightTheme;

        ActionHistoryPath path = GetRootPath();

        History.DoAction( s =>
          {
            Scene scene = (Scene)GetContextByRootPath( path );
            scene.AutomaticLights.LightTheme = value;

            OnPropertyChanged( new PropertyChangedArgs( PROPERTY_LIGHT_THEME ) );
            return true;
          },
          s =>
          {
            Scene scene = (Scene)GetContextByRootPath( path );
            scene.AutomaticLights.LightTheme = oldVal;
            OnPropertyChanged( new PropertyChangedArgs( PROPERTY_LIGHT_THEME ) );
            return true;
          }
          );

      }
    }


    /// <summary>
    /// Range -100 to 100, enforced in ActionBrightness.
    /// </summary>
    [Category( "Lights" )]
    [Editor( typeof( TrackbarEditor ), typeof( UITypeEditor ) )]
    [TrackbarEditorProperties( -100, 100 )]
    public int Brightness
    {
      get
      {
        return Data.AutomaticLights.Brightness;
      }
      set
      {
        ActionBrightness( value, Brightness );
      }
    }

    /// <summary>
    /// Records an undoable brightness change; the trackbar also calls it at drag start, passing the
    /// value from before the drag as oldVal.
    /// </summary>
    protected void ActionBrightness( int value, int oldVal )
    {
      if( value < -100 || value > 100 )
        throw new System.ArgumentOutOfRangeException( DataProperties.PGWSceneRoot.Brightness, "Value must range from -100 to 100." );

      ActionHistoryPath path = GetRootPath();

      History.DoAction( s =>
      {
        Scene scene = (Scene)GetContextByRootPath( path );
        scene.AutomaticLights.Brightness = value;
        OnPropertyChanged( new PropertyChangedArgs( PROPERTY_BRIGHTNESS ) );
        return true;
      },
        s =>
        {
          Scene scene = (Scene)GetContextByRootPath( path );
          scene.AutomaticLights.Brightness = oldVal;
          OnPropertyChanged( new PropertyChangedArgs( PROPERTY_BRIGHTNESS ) );
          return true;
        }
        );
    }


    [Category( "Lights" )]
    [Editor( typeof( TrackbarEditor ), typeof( UITypeEditor ) )]
    [TrackbarEditorProperties( -100, 100 )]
    public int Contrast
    {
      get
      {
        return Data.AutomaticLights.Contrast;
      }
      set
      {
        ActionContrast( value, Contrast );
      }
    }

    /// <summary>
    /// Same pattern and range as ActionBrightness, applied to contrast.
    /// </summary>
    protected void ActionContrast( int value, int oldVal )
    {
      if( value < -100 || value > 100 )
        throw new System.ArgumentOutOfRangeException( DataProperties.PGWSceneRoot.Contrast, "Value must range from -100 to 100." );

      ActionHistoryPath path = GetRootPath();

      History.DoAction( s =>
      {
        Scene scene = (Scene)GetContextByRootPath( path );
        scene.AutomaticLights.Contrast = value;
        OnPropertyChanged( new PropertyChangedArgs( PROPERTY_CONTRAST ) );
        return true;
      },
        s =>
        {
          Scene scene = (Scene)GetContextByRootPath( path );
          scene.AutomaticLights.Contrast = oldVal;
          OnPropertyChanged( new PropertyChangedArgs( PROPERTY_CONTRAST ) );
          return true;
        }
        );
    }



    #region IActionHistoryContext

    /// <summary>
    /// Forwarded to the business object's history context.
    /// </summary>
    [Browsable( false )]
    public Boolean IsHistoryEnabled
    {
      get { return m_historyContext.IsHistoryEnabled; }
    }

    [Browsable( false )]
    public ActionHistory History
    {
      get { return m_historyContext.History; }
    }

    /// <summary>
    /// The path consists only of the business object's name.
    /// </summary>
    public virtual ActionHistoryPath GetRootPath()
    {
      return new ActionHistoryPath( m_BCBaseObject.Name );
    }

    /// <summary>
    /// The path is ignored: the root scene is the only context, so every do and undo lambda ends up
    /// with Data.
    /// </summary>
    public Object GetContextByRootPath( ActionHistoryPath path )
    {
      // The root object only
      return this.Data;
    }

    #endregion IActionHistoryContext



    #region ITrackbarEditorFeedback
    /// <summary>
    /// A drag sends BeginChange once, which records an undoable action from originalValue to value.
    /// Later Changing events write straight to the scene for preview, without history entries.
    /// Names not listed here are ignored.
    /// </summary>
    public void TrackbarEditorValueChanged( ITypeDescriptorContext context, Object value, Object originalValue, TrackbarEditorFeedbackValueChangeType changeType )
    {
      switch( context.PropertyDescriptor.Name )
      {
        case PROPERTY_BACK_SPHERE_PERCENT:
          switch( changeType ) {
            // Passing originalValue as the old value makes undo return to the value from before
            // the drag, not to a preview value.
            case TrackbarEditorFeedbackValueChangeType.BeginChange: this.ActionBackSpherePercent( (int)value, (int)originalValue ); break;
            case TrackbarEditorFeedbackValueChangeType.Changing:  this.SetBackSpherePercent( (int)value ); break;
          }
          break;

        case PROPERTY_BACK_TEXTURE_PERCENT:
          switch( changeType ) {
            case TrackbarEditorFeedbackValueChangeType.BeginChange: this.ActionBackTexturePercent( (int)value, (int)originalValue ); break;
            case TrackbarEditorFeedbackValueChangeType.Changing:  this.SetBackTexturePercent( (int)value ); break;
          }
          break;

        case PROPERTY_BRIGHTNESS:
          switch( changeType ) {
            case TrackbarEditorFeedbackValueChangeType.BeginChange: this.ActionBrightness( (int)value, (int)originalValue ); break;
            case TrackbarEditorFeedbackValueChangeType.Changing:  this.SetBrightness( (int)value ); break;
          }
          break;

        case PROPERTY_CONTRAST:
          switch( changeType ) {
            case TrackbarEditorFeedbackValueChangeType.BeginChange: this.ActionContrast( (int)value, (int)originalValue ); break;
            case TrackbarEditorFeedbackValueChangeType.Changing:  this.SetContrast( (int)value ); break;
          }
          break;
      }
    }
    #endregion

    /// <summary>
    /// Direct preview write with the same /50 scale as BackSpherePercent, followed by a background
    /// refresh on the business object.
    /// </summary>
    protected void SetBackSpherePercent( int value )
    {
      Data.BackHalfSpherePercent = (double)(value / 50f);
      ((Logic.BCSceneRoot)m_BCBaseObject).SetBackground( false );
    }


    protected void SetBackTexturePercent( int value )
    {
      // Same preview path with the /100 scale.
      Data.BackTexturePercent = (double)(value / 100f);
      ((Logic.BCSceneRoot)m_BCBaseObject).SetBackground( false );
    }


    /// <summary>
    /// Preview brightness without history; the business object then applies brightness and
    /// contrast.
    /// </summary>
    protected void SetBrightness( int value )
    {
      Data.AutomaticLights.Brightness = value;
      ((Logic.BCSceneRoot)m_BCBaseObject).UpdateBrightnessContrast();
    }


    /// <summary>
    /// Preview contrast, which goes through the same brightness/contrast update as SetBrightness.
    /// </summary>
    protected void SetContrast( int value )
    {
      Data.AutomaticLights.Contrast = value;
      ((Logic.BCSceneRoot)m_BCBaseObject).UpdateBrightnessContrast();
    }
  }
}
