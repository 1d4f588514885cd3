/*
 * Holds the fill settings for one of five modes (solid color, gradient, image, texture or hatch
 * pattern), plus a transparency and a 3D shade amount, and paints them into a rectangle, ellipse,
 * pie, polygon or path. Each public Fill method records the target shape in internal fields
 * (fillShape, boundingRect, pathToFill, the pie angles, drawShaded) and then calls
 * PaintBackground. PaintBackground checks the bounds and dispatches on BackgroundType to one
 * painter. Most painters build a brush and pass it to FillTheShape, which draws the recorded
 * shape; the image painter clips to the shape and draws the bitmap instead. Property setters raise
 * FireChangedEvent only when a value really changes, and image and texture file names load their
 * bitmaps as soon as they are set. SerializeToElement and SerializeFromElement write and read
 * every setting as XML elements in one fixed order.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Design;
using System.Drawing.Drawing2D;
using System.Drawing.Imaging;
using System.IO;
using System.Windows.Forms;
using System.Windows.Forms.Design;
using System.Xml;

namespace SolvoTro.IxsaVex.Charting
{
	#region Background Class
	/// <summary>
	/// Summary description for Background.
	/// </summary>
	[TypeConverter( typeof(BackgroundConverter) ),
	DefaultPropertyAttribute("Type"),
	Browsable(true),
	CLSCompliant(true),
	Description("Expand to see the Background Options")]
	public partial class Background : PropertyObject
	{
		#region Fields
		/// <summary>
		/// Selects which painter PaintBackground calls; Simple is the default mode.
		/// </summary>
		private BackgroundType propType = BackgroundType.Simple;
		/// <summary>
		/// Percent from 0 to 100, enforced by the Transparency setter. The painters turn it into
		/// alpha as (100 - value) * 255 / 100, so 0 is fully opaque and 100 is invisible.
		/// </summary>
		private int propTransparency = 0;

		private Color propColor = Color.White;

		/// <summary>
		/// File name only; the bitmap loaded from it is kept in the image field below.
		/// </summary>
		private string propImageFile = "";
		private PositionEffect propPosition = PositionEffect.Stretch;
		private Color propTransparentColor = Color.Transparent;

		private GradientType propGradientStyle = GradientType.VerticalBottomUp;
		private Color propGradientStartColor = Color.DeepSkyBlue;
		private Color propGradientEndColor = Color.MediumBlue;

		private HatchStyle propPatternStyle = HatchStyle.BackwardDiagonal;
		private Color propPatternForegroundColor = Color.Black;
		private Color propPatternBackgroundColor = Color.White;

		private string propTextureImageFile = "";

		/// <summary>
		/// Percent from 0 to 100 passed to DefaultColors.GetShadowColor when drawShaded is set.
		/// FillPolygon also uses it to set the strength of its gray overlay.
		/// </summary>
		private int prop3DShadeAmount = 40;

		/// <summary>
		/// Shape state. Each Fill method writes it just before painting, and the painters and
		/// FillTheShape read it, so what gets drawn depends only on the most recent Fill call.
		/// </summary>
		internal FillShape fillShape = FillShape.Rect;
		/// <summary>
		/// Copies of the bounds of the shape most recently filled.
		/// </summary>
		internal PointF invalidateLocation;
		internal SizeF invalidateSize;
		internal RectangleF boundingRect;
		/// <summary>
		/// Used only when fillShape is Path; it holds a reference to the caller's path, not a path
		/// of its own.
		/// </summary>
		internal GraphicsPath pathToFill;
		internal float pieStartAngle = 0;
		internal float pieSpanAngle = 0;
		/// <summary>
		/// When true, the simple, gradient and pattern painters darken their colors through
		/// DefaultColors.GetShadowColor.
		/// </summary>
		internal bool drawShaded = false;

		/// <summary>
		/// Bitmaps loaded from ImageFile and TextureImageFile. When one is null, its painter fills
		/// the shape with solid black.
		/// </summary>
		internal Bitmap image = null;
		internal Bitmap textureImage = null;
		#endregion

		#region Constructors
		/// <summary>
		/// Default constructor, used only during serialize and deserialize methods.
		/// </summary>
		public Background()
		{
		}

		/// <summary>
		/// Construct a background object, simple type.
		/// </summary>
		/// <param name="transparency">Transparency percent 0-100</param>
		/// <param name="c">Color to use</param>
		public Background( int transparency, Color c )
		{
			BackgroundType = BackgroundType.Simple;
			// Goes through the range-checked setter, so a transparency outside 0-100 makes the
			// constructor throw ArgumentOutOfRangeException.
			Transparency = transparency;
			Color = c;
		}

		/// <summary>
		/// Construct a background object, gradient type.
		/// </summary>
		/// <param name="transparency">Transparency percent 0-100</param>
		/// <param name="startGradient">Gradient start color</param>
		/// <param name="endGradient">Gradient end color</param>
		public Background( int transparency, Color startGradient, Color endGradient, GradientType type )
		{
			// BackgroundType is assigned before the mode-specific settings, so PaintBackground
			// always picks the gradient painter for this object.
			BackgroundType = BackgroundType.Gradient;
			Transparency = transparency;
			GradientStartColor = startGradient;
			GradientEndColor = endGradient;
			GradientStyle = type;
		}

		/// <summary>
		/// Construct a background object, image type.
		/// </summary>
		/// <param name="transparency">Transparency percent 0-100</param>
		/// <param name="imageFile">Image file name (.bmp, .jpg, .gif)</param>
		/// <param name="pe">Position to use for the image</param>
		/// <param name="transparencyColor">Color to use as transparent</param>
		public Background( int transparency, string imageFile, PositionEffect pe, Color transparencyColor )
		{
			BackgroundType = BackgroundType.Image;
			Transparency = transparency;
			ImageFile = imageFile;
			image = new Bitmap( imageFile );
			Position = pe;
			TransparentColor = transparencyColor;
		}

		/// <summary>
		/// Construct a background object, texture type.
		/// </summary>
		/// <param name="transparency">Transparency percent 0-100</param>
		/// <param name="textureFile">Texture image file name (.bmp, .jpg, .gif)</param>
		/// <param name="transparencyColor">Color to use as transparent</param>
		public Background( int transparency, string textureFile, Color transparencyColor )
		{
			BackgroundType = BackgroundType.Texture;
			Transparency = transparency;
			TextureImageFile = textureFile;
			textureImage = new Bitmap( propTextureImageFile );
			TransparentColor = transparencyColor;
		}

		/// <summary>
		/// Construct a background object, pattern type.
		/// </summary>
		/// <param name="transparency">Transparency percent 0-100</param>
		/// <param name="back">Background color to be used in the pattern</param>
		/// <param name="fore">Foreground color to be used in the pattern</param>
		/// <param name="hs">Pattren style type</param>
		public Background( int transparency, Color back, Color fore, HatchStyle hs )
		{
			BackgroundType = BackgroundType.Pattern;
			Transparency = transparency;
			PatternBackgroundColor = back;
			PatternForegroundColor = fore;
			PatternStyle = hs;
		}
		#endregion

		#region Properties - Background
		/// <summary>
		/// RefreshProperties.All makes a property grid re-read every property after the mode
		/// changes.
		/// </summary>
		[CategoryAttribute("Background"),
		BrowsableAttribute(true),
		NotifyParentPropertyAttribute(true),
		DefaultValueAttribute(BackgroundType.Simple),
		DescriptionAttribute("Determines the fill mode of the background object."),
		RefreshPropertiesAttribute( RefreshProperties.All )]
		public BackgroundType BackgroundType
		{
			get { return propType; }
			set
			{
				// Assigning the current value raises no event; every setter in this class follows
				// this pattern.
				if ( propType != value )
				{
					propType = value;
					FireChangedEvent();
				}
			}
		}

		[CategoryAttribute("Background"),
		BrowsableAttribute(true),
		NotifyParentPropertyAttribute(true),
		DefaultValueAttribute(0),
		DescriptionAttribute("Specifies the transparency of the background (0-100%) where 0 is opaque and 100 is completely transparent."),
		RefreshPropertiesAttribute( RefreshProperties.Repaint )]
		public int Transparency
		{
			get { return propTransparency; }
			set 
			{ 
				// An out-of-range value throws and leaves the stored transparency unchanged, so 0
				// to 100 is an invariant of the field.
				if ( value >= 0 && value <= 100 )
				{
					if ( propTransparency != value )
					{
						propTransparency = value;
						FireChangedEvent();
					}
				}
				else
				{
					throw new ArgumentOutOfRangeException( "Invalid Transparency value passed to Background's set transparency." );
				}
			}
		}

		[CategoryAttribute("Simple"),
		BrowsableAttribute(true),
		NotifyParentPropertyAttribute(true),
		DescriptionAttribute("Defines the simple background type color.")]
		public Color Color
		{
			get { return propColor; }
			set 
			{ 
				if ( propColor != value )
				{
					propColor = value;
					FireChangedEvent();
				}
			}
		}
		/// <summary>
		/// ShouldSerializeColor and ResetColor follow the designer's ShouldSerialize/Reset naming
		/// pattern: the color is persisted only when it differs from White, and a reset puts White
		/// back and raises the change event.
		/// </summary>
		private bool ShouldSerializeColor()
		{
			return propColor != Color.White;
		}
		private void ResetColor()
		{
			propColor = Color.White;
			FireChangedEvent();
		}
		#endregion

		#region Properties - Image
		[CategoryAttribute("Image"),
		BrowsableAttribute(true),
		NotifyParentPropertyAttribute(true),
		DescriptionAttribute("Specifies the name of the image file to use as the background."),
		DefaultValueAttribute(""),
		EditorAttribute( typeof(System.Windows.Forms.Design.FileNameEditor), typeof(UITypeEditor) )]
		public string ImageFile
		{
			get { return propImageFile; }
			set 
			{ 
				if ( propImageFile != value )
				{
					// Every new non-empty file name loads a bitmap immediately; an empty name
					// clears it. An invalid name throws before propImageFile is changed.
					Bitmap newImage = ( value == null || value.Length == 0 ) ? null : new Bitmap( value );
					propImageFile = value;
					image = newImage;
					FireChangedEvent();
				}
			}
		}
		/// <summary>
		/// Returns true only when a non-empty file name is set; ResetImage clears both the name and
		/// the loaded bitmap.
		/// </summary>
		private bool ShouldSerializeImage() 
		{           
			if ( propImageFile == null || propImageFile.Length == 0 ) 
				return false;
			return true;
		}
		private void ResetImage()
		{
			propImageFile = "";
			image = null;
			FireChangedEvent();
		}

		[CategoryAttribute("Image"),
		BrowsableAttribute(true),
		NotifyParentPropertyAttribute(true),
		DefaultValueAttribute(PositionEffect.Stretch),
		DescriptionAttribute("Specifies the effect to use when positioning the background image.")]
		public PositionEffect Position
		{
			get { return propPosition; }
			set 
			{ 
				if ( propPosition != value )
				{
					propPosition = value;
					FireChangedEvent();
				}
			}
		}

		[CategoryAttribute("Image"),
		BrowsableAttribute(true),
		NotifyParentPropertyAttribute(true),
		DescriptionAttribute("Specifies the transparent color used internally in an image.")]
		public Color TransparentColor
		{
			get { return propTransparentColor; }
			set 
			{ 
				if ( propTransparentColor != value )
				{
					propTransparentColor = value;
					FireChangedEvent();
				}
			}
		}
		/// <summary>
		/// The default is Color.Transparent, so the value is persisted only after a real
		/// transparent key color has been chosen.
		/// </summary>
		private bool ShouldSerializeTransparentColor()
		{
			return propTransparentColor != Color.Transparent;
		}
		private void ResetTransparentColor()
		{
			propTransparentColor = Color.Transparent;
			FireChangedEvent();
		}
		#endregion

		#region Properties - Gradient
		[CategoryAttribute("Gradient"),
		BrowsableAttribute(true),
		NotifyParentPropertyAttribute(true),
		DescriptionAttribute("Specifies the style and direction of the gradient."),
		DefaultValueAttribute(GradientType.VerticalBottomUp)]
		public GradientType GradientStyle
		{
			get { return propGradientStyle; }
			set 
			{ 
				if ( propGradientStyle != value )
				{
					propGradientStyle = value;
					FireChangedEvent();
				}
			}
		}

		[CategoryAttribute("Gradient"),
		BrowsableAttribute(true),
		NotifyParentPropertyAttribute(true),
		DescriptionAttribute("Specifies the gradient start color.")]
		public Color GradientStartColor
		{
			get { return propGradientStartColor; }
			set 
			{ 
				if ( propGradientStartColor != value )
				{
					propGradientStartColor = value;
					FireChangedEvent();
				}
			}
		}
		/// <summary>
		/// The start color is persisted only when it differs from DeepSkyBlue, the field's initial
		/// value.
		/// </summary>
		private bool ShouldSerializeGradientStartColor()
		{
			return propGradientStartColor != Color.DeepSkyBlue;
		}
		private void ResetGradientStartColor()
		{
			propGradientStartColor = Color.DeepSkyBlue;
			FireChangedEvent();
		}

		[CategoryAttribute("Gradient"),
		BrowsableAttribute(true),
		NotifyParentPropertyAttribute(true),
		DescriptionAttribute("Specifies the gradient end color.")]
		public Color GradientEndColor
		{
			get { return propGradientEndColor; }
			set 
			{ 
				if ( propGradientEndColor != value )
				{
					propGradientEndColor = value;
					FireChangedEvent();
				}
			}
		}
		/// <summary>
		/// The end color is persisted only when it differs from MediumBlue, and the reset method
		/// below restores that value.
		/// </summary>
		private bool ShouldSerializeGradientEndColor()
		{
			return propGradientEndColor != Color.MediumBlue;
		}
		private void ResetGradientGradientEndColor()
		{
			propGradientEndColor = Color.MediumBlue;
			FireChangedEvent();
		}
		#endregion

		#region Properties - Pattern
		[CategoryAttribute("Pattern"),
		BrowsableAttribute(true),
		NotifyParentPropertyAttribute(true),
		DescriptionAttribute("Specifies the pattern style."),
		DefaultValueAttribute(HatchStyle.BackwardDiagonal)]
		public HatchStyle PatternStyle
		{
			get { return propPatternStyle; }
			set 
			{ 
				if ( propPatternStyle != value )
				{
					propPatternStyle = value;
					FireChangedEvent();
				}
			}
		}

		[CategoryAttribute("Pattern"),
		BrowsableAttribute(true),
		NotifyParentPropertyAttribute(true),
		DescriptionAttribute("Specifies the pattern foreground color.")]
		public Color PatternForegroundColor
		{
			get { return propPatternForegroundColor; }
			set 
			{ 
				if ( propPatternForegroundColor != value )
				{
					propPatternForegroundColor = value;
					FireChangedEvent();
				}
			}
		}
		/// <summary>
		/// The pattern foreground is persisted unless it is Black, the initial value of its field.
		/// </summary>
		private bool ShouldSerializePatternForegroundColor()
		{
			return propPatternForegroundColor != Color.Black;
		}
		private void ResetPatternForegroundColor()
		{
			propPatternForegroundColor = Color.Black;
			FireChangedEvent();
		}

		[CategoryAttribute("Pattern"),
		BrowsableAttribute(true),
		NotifyParentPropertyAttribute(true),
		DescriptionAttribute("Specifies the pattern background color.")]
		public Color PatternBackgroundColor
		{
			get { return propPatternBackgroundColor; }
			set 
			{ 
				if ( propPatternBackgroundColor != value )
				{
					propPatternBackgroundColor = value;
					FireChangedEvent();
				}
			}
		}
		/// <summary>
		/// The pattern background is persisted unless it is White, the initial value of its field.
		/// </summary>
		private bool ShouldSerializePatternBackgroundColor()
		{
			return propPatternBackgroundColor != Color.White;
		}
		private void ResetPatternBackgroundColor()
		{
			propPatternBackgroundColor = Color.White;
			FireChangedEvent();
		}
		#endregion

		#region Properties - Texture
		[CategoryAttribute("Texture"),
		BrowsableAttribute(true),
		NotifyParentPropertyAttribute(true),
		DescriptionAttribute("Specifies the name of the image file to use for texture type background."),
		DefaultValueAttribute(""),
		EditorAttribute( typeof(System.Windows.Forms.Design.FileNameEditor), typeof(UITypeEditor) )]
		public string TextureImageFile
		{
			get { return propTextureImageFile; }
			set 
			{ 
				if ( propTextureImageFile != value )
				{
					// Same eager load as ImageFile: an empty name clears it, and a bad name throws
					// before the field is updated.
					Bitmap newTexture = ( value == null || value.Length == 0 ) ? null : new Bitmap( value );
					propTextureImageFile = value;
					textureImage = newTexture;
					FireChangedEvent();
				}
			}
		}
		/// <summary>
		/// Returns true only when a texture file name is set; ResetTextureImage clears both the
		/// name and the loaded texture bitmap.
		/// </summary>
		private bool ShouldSerializeTextureImage() 
		{           
			if ( propTextureImageFile == null || propTextureImageFile.Length == 0 ) 
				return false;
			return true;
		}
		private void ResetTextureImage()
		{
			propTextureImageFile = "";
			textureImage = null;
			FireChangedEvent();
		}
		#endregion

		#region Properties - Miscellaneous
		[CategoryAttribute("Background"),
		BrowsableAttribute(true),
		NotifyParentPropertyAttribute(true),
		DefaultValueAttribute(40),
		DescriptionAttribute("Specifies the amount to shade the shadowed surfaces of a 3D object (0-100%) where 0 is not shaded and 100 is completely dark"),
		RefreshPropertiesAttribute( RefreshProperties.Repaint )]
		public int Shade3DAmount
		{
			get { return prop3DShadeAmount; }
			set 
			{ 
				// Follows the same 0-100 rule as Transparency: an out-of-range value throws and
				// the stored amount stays unchanged.
				if ( value >= 0 && value <= 100 )
				{
					if ( prop3DShadeAmount != value )
					{
						prop3DShadeAmount = value;
						FireChangedEvent();
					}
				}
				else
				{
					throw new ArgumentOutOfRangeException( "Invalid ShadeAmount  value passed to Background's set Shade3DAmount." );
				}
			}
		}
		#endregion
		#region Functions to Paint
		/// <summary>
		/// These FillRect overloads only unwrap the Graphics or the rectangle and forward to the
		/// location-and-size overload.
		/// </summary>
		public void FillRect( PaintEventArgs e, PointF location, SizeF size )
		{
			FillRect( e.Graphics, location, size );
		}

		public void FillRect( PaintEventArgs e, RectangleF rectToFill )
		{
			FillRect( e.Graphics, rectToFill.Location, rectToFill.Size );
		}

		/// <summary>
		/// Paint the rectangle using the storage settings
		/// </summary>
		/// <param name="g">The Graphics object used for painting</param>
		/// <param name="rectToFill">Rectangle to fill</param>
		public void FillRect( Graphics g, RectangleF rectToFill )
		{
			FillRect( g, rectToFill.Location, rectToFill.Size );
		}

		/// <summary>
		/// Paint the ellipse based on the embedded settings
		/// </summary>
		/// <param name="e">The PaintEventArgs used for painting</param>
		/// <param name="rectToFill">Bounding rectanble used for painting</param>
		public void FillEllipse( PaintEventArgs e, RectangleF rectToFill )
		{
			FillEllipse( e.Graphics, rectToFill );
		}

		/// <summary>
		/// Paint the ellipse based on the embedded settings
		/// </summary>
		/// <param name="g">The Graphics object used for painting</param>
		/// <param name="rectToFill">Bounding rectanble used for painting</param>
		public void FillEllipse( Graphics g, RectangleF rectToFill )
		{
			// An ellipse is never shaded. Its bounding rectangle serves as the fill area, the
			// gradient frame and the clip for images.
			drawShaded = false;
			invalidateLocation = rectToFill.Location;
			invalidateSize = rectToFill.Size;
			fillShape = FillShape.Ellipse;
			boundingRect = rectToFill;
			PaintBackground( g );
		}

		/// <summary>
		/// Passing RectangleF.Empty makes FillThePath compute the bounds from the polygon's own
		/// points.
		/// </summary>
		public void FillPolygon( Graphics g, PointF[] points, bool shaded)
		{
			RectangleF emptyRect = RectangleF.Empty;
			FillPolygon( g, points, shaded, ref emptyRect );
		}

		/// <summary>
		/// Paint the polygon based on the embedded settings.
		/// When shaded and the type is Image or Texture, a semi-transparent simple fill
		/// is painted over the shape; the settings are restored afterwards.
		/// </summary>
		/// <param name="g">The Graphics object used for painting</param>
		/// <param name="points">The array of points to use as the shape</param>
		/// <param name="shaded">True if the shape should be drawn shaded</param>
		/// <param name="boundingRect">The bounding rect of the shape, empty to compute it</param>
		public void FillPolygon( Graphics g, PointF[] points, bool shaded, ref RectangleF boundingRect)
		{
			// drawShaded must be set before the first fill, because the painters read it while
			// FillThePath runs.
			drawShaded = shaded;
			this.boundingRect = boundingRect;
			try
			{
				using ( GraphicsPath path = new GraphicsPath() )
				{
					// Save the background type and color
					BackgroundType savedType = propType;
					Color savedColor = propColor;
					int savedTransparency = propTransparency;

					// Consecutive points are joined and CloseFigure adds the edge back to the
					// first point. For example, three points give two lines plus the closing edge.
					// With fewer than two points the path stays empty, PathPoints[0] throws inside
					// FillThePath, and the catch below leaves the shape unpainted.
					path.StartFigure();
					for ( int i=1; i<points.Length; i++ )
					{
						path.AddLine( points[i-1], points[i] );
					}
					path.CloseFigure();
					FillThePath( g, path );

					// Check to see if we need to shade it
					if ( drawShaded )
					{
						// Was not simple, we only supported simple, so shade over it in simple
						if ( BackgroundType.Image == propType || BackgroundType.Texture == propType )
						{
							// Image and texture painters ignore drawShaded, so a gray simple fill
							// is laid over them instead. With Shade3DAmount 40, transparency
							// becomes 60 and alpha (40*255)/100 = 102. drawShaded is still true at
							// this point, so SimpleBackground also passes DimGray through
							// GetShadowColor.
							propType = BackgroundType.Simple;
							propColor = Color.DimGray;
							propTransparency = 100-prop3DShadeAmount;

							FillThePath( g, path );
						}
					}

					// Restore the background type and color
					propType = savedType;
					propColor = savedColor;
					propTransparency = savedTransparency;
				}
			}
			catch ( Exception )
			{
			}
		}

		/// <summary>
		/// Paint the path based on the embedded settings
		/// </summary>
		/// <param name="e">The PaintEventArgs used for painting</param>
		/// <param name="path">The polygon to use as the shape, already built by caller</param>
		public void FillPath( PaintEventArgs e, GraphicsPath path )
		{
			FillPath( e.Graphics, path );
		}

		/// <summary>
		/// Paint the path based on the embedded settings
		/// </summary>
		/// <param name="g">The Graphics object used for painting</param>
		/// <param name="path">The polygon to use as the shape, already built by caller</param>
		public void FillPath( Graphics g, GraphicsPath path )
		{
			// The bounds are always cleared here, so FillThePath recomputes them from the path's
			// points.
			drawShaded = false;
			boundingRect = RectangleF.Empty;
			FillThePath( g, path );
		}

		protected void FillThePath( Graphics g, GraphicsPath path )
		{
			// RectangleF.Empty equals (0,0,0,0), so a caller rectangle of exactly that size also
			// triggers recomputation. For example, points (10,20), (30,5) and (15,40) give X from
			// 10 to 30 and Y from 5 to 40, so the bounds become (10, 5, 20, 35).
			if ( boundingRect == RectangleF.Empty )
			{
				PointF origin = path.PathPoints[0];
				float minX = origin.X;
				float maxX = origin.X;
				float minY = origin.Y;
				float maxY = origin.Y;
				for ( int i=1;i<path.PointCount;i++ )
				{
					origin = (PointF)path.PathPoints.GetValue( i );
					if ( minX > origin.X )
						minX = origin.X;
					if ( maxX < origin.X )
						maxX = origin.X;
					if ( minY > origin.Y )
						minY = origin.Y;
					if ( maxY < origin.Y )
						maxY = origin.Y;
				}
				boundingRect.X = minX;
				boundingRect.Y = minY;
				boundingRect.Width = maxX - minX;
				boundingRect.Height = maxY - minY;
			}
			// The path keeps its absolute coordinates; boundingRect only frames the gradients and
			// the image or texture placement around it.
			invalidateLocation = boundingRect.Location;
			invalidateSize = boundingRect.Size;
			fillShape = FillShape.Path;
			pathToFill = path;
			PaintBackground( g );
		}

		/// <summary>
		/// Paint a pie based on the embedded settings
		/// </summary>
		public void FillPie( PaintEventArgs e, RectangleF rectToFill, float startAngle, float spanAngle )
		{
			// The pie is cut from the ellipse inscribed in rectToFill. Angles are in degrees, as
			// GDI+ FillPie expects, and are stored for FillTheShape and the image clip.
			drawShaded = false;
			invalidateLocation = rectToFill.Location;
			invalidateSize = rectToFill.Size;
			fillShape = FillShape.Pie;
			boundingRect = rectToFill;
			pieStartAngle = startAngle;
			pieSpanAngle = spanAngle;
			PaintBackground( e.Graphics );
		}

		/// <summary>
		/// Walk though our type and call the right paint routine to paint it
		/// </summary>
		protected void PaintBackground( Graphics g )
		{
			// NaN or infinite bounds, for example from a path whose points are not numbers, are
			// logged to Trace and nothing is painted. An unknown BackgroundType throws
			// ArgumentException, which is not caught in this method.
			if ( float.IsNaN( boundingRect.X ) || float.IsInfinity( boundingRect.X ) ||
				 float.IsNaN( boundingRect.Y ) || float.IsInfinity( boundingRect.Y ) ||
				 float.IsNaN( boundingRect.Width ) || float.IsInfinity( boundingRect.Width ) ||
				 float.IsNaN( boundingRect.Height ) || float.IsInfinity( boundingRect.Height ) )
			{
				System.Diagnostics.Trace.WriteLine( "Invalid BoundingRect in Background.PaintBackground()!" );
				return;
			}
			switch ( this.BackgroundType )
			{
				case BackgroundType.Simple :
					this.SimpleBackground( g );
					break;

				case BackgroundType.Gradient :
					this.GradientBackground( g );
					break;

				case BackgroundType.Image :
					this.ImageBackground( g );
					break;

				case BackgroundType.Texture :
					this.TextureBackground( g );
					break;

				case BackgroundType.Pattern :
					this.PatternBackground( g );
					break;

				default :
					throw new System.ArgumentException("Unknown background type property value in Background.Paint().");
			}
		}

		private void SimpleBackground( Graphics g )
		{
			try
			{
				// Shading is applied to the chosen color before the alpha is set, so the darkened
				// color still gets the configured transparency.
				Color c = drawShaded ? DefaultColors.GetShadowColor( Color, prop3DShadeAmount ) : Color;
				// The integer formula gives, for example, transparency 25 -> (75*255)/100 = 191, 0
				// -> 255 and 100 -> 0.
				int alpha = ((100-Transparency)*255) / 100;
				Color alphaColor = Color.FromArgb( alpha, c );

				using ( SolidBrush sb = new SolidBrush( alphaColor ) )
				{
					FillTheShape( g, sb );
				}
			}
			catch ( Exception )
			{
			}
		}
		private void GradientBackground( Graphics g )
		{
			try
			{
				PointF location=boundingRect.Location;
				SizeF size=boundingRect.Size;

				// Both ends share the same alpha unless their color is Transparent, in which case
				// that end gets alpha 0. Comparing by ToArgb matches both Color.Transparent and an
				// unnamed color with the same ARGB value.
				int alphaStart = ((100-Transparency)*255) / 100;
				if ( propGradientStartColor.ToArgb() == Color.Transparent.ToArgb() )
					alphaStart = 0;
				int alphaEnd = ((100-Transparency)*255) / 100;
				if ( propGradientEndColor.ToArgb() == Color.Transparent.ToArgb() )
					alphaEnd = 0;
				// FromArgb(alpha, color) keeps the RGB of the setting and replaces only its alpha.
				Color c1 = Color.FromArgb( alphaStart, GradientStartColor );
				Color c2 = Color.FromArgb( alphaEnd, GradientEndColor );

				// Shading runs after alpha is applied, so GetShadowColor receives the
				// semi-transparent colors.
				if ( drawShaded )
				{
					c1 = DefaultColors.GetShadowColor( c1, prop3DShadeAmount );
					c2 = DefaultColors.GetShadowColor( c2, prop3DShadeAmount );
				}

				switch ( GradientStyle )
				{
					case GradientType.VerticalBottomUp:
					case GradientType.VerticalTopDown:
					{
						if ( GradientType.VerticalBottomUp == GradientStyle )
						{
							// Bottom-up puts the start color at the bottom edge; the gradient line
							// ends one unit above the top edge, where the end color sits.
							PointF ptFrom = new PointF( location.X, location.Y + size.Height );
							PointF ptTo = new PointF( location.X, location.Y - 1 );
							using ( LinearGradientBrush lgb = new LinearGradientBrush( ptFrom, ptTo, c1, c2 ) )
							{
								lgb.GammaCorrection = true;
								FillTheShape( g, lgb );
							}
						}
						else
						{
							// Top-down is the reverse of the branch above: the start color sits
							// one unit above the top edge and the end color at the bottom edge.
							PointF ptFrom = new PointF( location.X, location.Y - 1 );
							PointF ptTo = new PointF( location.X, location.Y + size.Height );
							using ( LinearGradientBrush lgb = new LinearGradientBrush( ptFrom, ptTo, c1, c2 ) )
							{
								lgb.GammaCorrection = true;
								FillTheShape( g, lgb );
							}
						}
						break;
					}
					case GradientType.VerticalMiddleOut:
					case GradientType.VerticalEdgesIn:
					{
						PointF ptFrom;
						PointF ptTo;
						if ( GradientType.VerticalMiddleOut == GradientStyle )
						{
							// MiddleOut runs from the vertical middle (start color) up to the top
							// edge (end color); EdgesIn runs from the top (start) down to the
							// middle (end).
							ptFrom = new PointF( location.X, location.Y + size.Height/2 );
							ptTo = new PointF( location.X, location.Y );
						}
						else
						{
							ptFrom = new PointF( location.X, location.Y );
							ptTo = new PointF( location.X, location.Y + size.Height/2 );
						}
						using ( LinearGradientBrush lgb = new LinearGradientBrush( ptFrom, ptTo, c1, c2 ) )
						{
							// TileFlipXY mirrors the half-height ramp into the lower half. For
							// example, with Y 0 and height 100, the colors at 0 and 100 match, and
							// the color at 50 is the other end.
							lgb.WrapMode = WrapMode.TileFlipXY;
							lgb.GammaCorrection = true;
							FillTheShape( g, lgb );
						}
						break;
					}
					case GradientType.HorizontalLeftRight:
					case GradientType.HorizontalRightLeft:
					{
						PointF ptFrom;
						PointF ptTo;
						if ( GradientType.HorizontalLeftRight == GradientStyle )
						{
							// LeftRight has the start color at the left edge, and RightLeft has it
							// at the right edge; each line spans the full width.
							ptFrom = new PointF( location.X, location.Y );
							ptTo = new PointF( location.X + size.Width, location.Y );
						}
						else
						{
							ptFrom = new PointF( location.X + size.Width, location.Y );
							ptTo = new PointF( location.X, location.Y );
						}
						using ( LinearGradientBrush lgb = new LinearGradientBrush( ptFrom, ptTo, c1, c2 ) )
						{
							lgb.GammaCorrection = true;
							FillTheShape( g, lgb );
						}
						break;
					}
					case GradientType.HorizontalMiddleOut:
					case GradientType.HorizontalEdgesIn:
					{
						PointF ptFrom;
						PointF ptTo;
						if ( GradientType.HorizontalMiddleOut == GradientStyle )
						{
							// Horizontal counterpart of the vertical middle/edges pair, but
							// TileFlipX mirrors only across X, which is the axis the ramp runs
							// along.
							ptFrom = new PointF( location.X + size.Width/2, location.Y );
							ptTo = new PointF( location.X, location.Y );
						}
						else
						{
							ptFrom = new PointF( location.X, location.Y );
							ptTo = new PointF( location.X + size.Width/2, location.Y );
						}
						using ( LinearGradientBrush lgb = new LinearGradientBrush( ptFrom, ptTo, c1, c2 ) )
						{
							lgb.WrapMode = WrapMode.TileFlipX;
							lgb.GammaCorrection = true;
							FillTheShape( g, lgb );
						}
						break;
					}
					case GradientType.DiagonalBottomLeftUpStartAt:
					case GradientType.DiagonalBottomLeftUpEndAt:
					{
						RectangleF rectFrom;
						float angle;
						// With a rectangle, LinearGradientBrush measures the angle clockwise from
						// the x-axis. At -45 the ramp runs from the bottom-left (start color)
						// toward the top-right; at 135 it runs the opposite way, so the end color
						// sits at the bottom-left.
						if ( GradientType.DiagonalBottomLeftUpStartAt == GradientStyle )
						{
							rectFrom = new RectangleF( location, size );
							angle = -45;
						}
						else
						{
							rectFrom = new RectangleF( location, size );
							angle = 135;
						}
						using ( LinearGradientBrush lgb = new LinearGradientBrush( rectFrom, c1, c2, angle ) )
						{
							lgb.GammaCorrection = true;
							FillTheShape( g, lgb );
						}
						break;
					}
					case GradientType.DiagonalBottomLeftUpMiddleOut:
					case GradientType.DiagonalBottomLeftUpEdgesIn:
					{
						// The brush frame is the bottom-left quarter of the bounds, and its
						// top-right corner is the shape's center. At 135 the start color is at
						// that center (MiddleOut); at -45 it is at the outer corner. TileFlipXY
						// mirrors this quarter ramp across the rest of the shape.
						RectangleF rectFrom = new RectangleF( location.X, location.Y + size.Height/2, size.Width/2, size.Height/2 );
						float angle;
						if ( GradientType.DiagonalBottomLeftUpMiddleOut == GradientStyle )
							angle = 135;
						else
							angle = -45;
						using ( LinearGradientBrush lgb = new LinearGradientBrush( rectFrom, c1, c2, angle ) )
						{
							lgb.WrapMode = WrapMode.TileFlipXY;
							lgb.GammaCorrection = true;
							FillTheShape( g, lgb );
						}
						break;
					}
					case GradientType.DiagonalTopLeftDownStartAt:
					case GradientType.DiagonalTopLeftDownEndAt:
					{
						RectangleF rectFrom = new RectangleF( location, size );
						float angle;
						if ( GradientType.DiagonalTopLeftDownStartAt == GradientStyle )
							angle = 45;
						else
							angle = 225;
						// At 45 the start color is at the top-left and the ramp runs toward the
						// bottom-right; 225 reverses it.
						using ( LinearGradientBrush lgb = new LinearGradientBrush( rectFrom, c1, c2, angle ) )
						{
							lgb.GammaCorrection = true;
							FillTheShape( g, lgb );
						}
						break;
					}
					case GradientType.DiagonalTopLeftDownMiddleOut:
					case GradientType.DiagonalTopLeftDownEdgesIn:
					{
						// Same idea as the bottom-left quarter case, using the top-left quarter.
						// At 225 the start color lands at the quarter's bottom-right corner, which
						// is the shape's center.
						RectangleF rectFrom = new RectangleF( location.X, location.Y, size.Width/2, size.Height/2 );
						float angle;
						if ( GradientType.DiagonalTopLeftDownMiddleOut == GradientStyle )
							angle = 225;
						else
							angle = 45;
						using ( LinearGradientBrush lgb = new LinearGradientBrush( rectFrom, c1, c2, angle ) )
						{
							lgb.WrapMode = WrapMode.TileFlipXY;
							lgb.GammaCorrection = true;
							FillTheShape( g, lgb );
						}
						break;
					}
					case GradientType.CornerFromTopLeft:
					case GradientType.CornerFromTopRight:
					case GradientType.CornerFromBottomRight:
					case GradientType.CornerFromBottomLeft:
					{
						using ( GraphicsPath path = new GraphicsPath() )
						{
							// A path gradient over the bounds with its center point moved to one
							// corner: the start color radiates from that corner and the end color
							// is on the rectangle's border.
							RectangleF cornerRect = new RectangleF( location, size );
							path.AddRectangle( cornerRect );
							using ( PathGradientBrush pgb = new PathGradientBrush( path ) )
							{
								if ( GradientStyle == GradientType.CornerFromTopLeft)
									pgb.CenterPoint = location;
								else if ( GradientType.CornerFromTopRight == GradientStyle )
									pgb.CenterPoint = new PointF( location.X + size.Width, location.Y );
								else if ( GradientType.CornerFromBottomRight == GradientStyle )
									pgb.CenterPoint = new PointF( location.X + size.Width, location.Y + size.Height );
								else
									pgb.CenterPoint = new PointF( location.X, location.Y + size.Height );
								pgb.CenterColor = c1;
								Color[] colors = { c2 };
								pgb.SurroundColors = colors;
								FillTheShape( g, pgb );
							}
						}
						break;
					}
					case GradientType.RadiallyCenterOut:
					case GradientType.RadiallyEdgesIn:
					{
						using ( GraphicsPath path = new GraphicsPath() )
						{
							// An ellipse fill gets an elliptical gradient so the ring follows its
							// outline; every other shape uses the rectangular bounds.
							if ( FillShape.Ellipse == fillShape ) // just cuz it looks better
								path.AddEllipse( boundingRect );
							else
								path.AddRectangle( boundingRect );
							using ( PathGradientBrush pgb = new PathGradientBrush( path ) )
							{
								// CenterOut puts the start color in the middle and the end color
								// at the outline; EdgesIn swaps the two colors.
								if ( GradientStyle == GradientType.RadiallyCenterOut )
								{
									pgb.CenterColor = c1;
									Color[] colors = { c2 };
									pgb.SurroundColors = colors;
								}
								else
								{
									pgb.CenterColor = c2;
									Color[] colors = { c1 };
									pgb.SurroundColors = colors;
								}
								FillTheShape( g, pgb );
							}
						}
						break;
					}
					case GradientType.ThreeDBubble:
					{
						using ( GraphicsPath path = new GraphicsPath() )
						{
							// The highlight sits a quarter of the size up and left of the center,
							// inside an ellipse 1.79 times the shape's size. For example, bounds
							// (0,0,100,100) give center (50,50), start point (25,25), size 179x179
							// and an ellipse from -64.5 to 114.5, which covers the whole shape.
							PointF center = new PointF( location.X + size.Width/2, location.Y + size.Height/2 );
							PointF startPt = new PointF( (int)(center.X - size.Width/4), (int)(center.Y - size.Height/4) );
							SizeF startSize = new SizeF( (int)(size.Width*1.79), (int)(size.Height*1.79) );
							PointF startLoc = new PointF( startPt.X - startSize.Width/2, startPt.Y - startSize.Height/2 );
							RectangleF startRect = new RectangleF( startLoc, startSize );
							path.AddEllipse( startRect );
							using ( PathGradientBrush pgb = new PathGradientBrush( path ) )
							{
								// The highlight is white with the start alpha and is not darkened
								// by shading; the start color itself is not used in this style.
								Color c0 = Color.FromArgb( alphaStart, Color.White );
								pgb.CenterColor = c0;
								Color[] colors = { c2 };
								pgb.SurroundColors = colors;
								FillTheShape( g, pgb );
							}
						}
						break;
					}
					default :
						// This throw is caught by the catch below, so an unknown gradient style
						// leaves the shape unpainted.
						throw new System.ArgumentException("Unknown gradient type property value in Background.GradientBackground().");
				}
			}
			catch ( Exception )
			{
			}
		}

		private void ImageBackground( Graphics g )
		{
			try
			{
				// Check for issues
				if ( null == image )
				{
					// With no bitmap loaded, the shape is filled solid black, whatever the
					// transparency.
					using ( SolidBrush sb = new SolidBrush( Color.Black ) )
					{
						FillTheShape( g, sb );
					}
					return;
				}

				// Save the current clip region
				Region savedClip = g.Clip;

				// Create the clip region we need
				using ( GraphicsPath path = new GraphicsPath() )
				{
					// The clip path repeats the recorded shape. Intersect keeps any clip the
					// caller has already set, and the saved clip is put back after drawing.
					switch ( fillShape )
					{
						case FillShape.Ellipse:
							path.AddEllipse( boundingRect );
							break;

						case FillShape.Path:
							path.AddPath( pathToFill, false );
							break;

						case FillShape.Pie:
							path.AddPie( boundingRect.X, boundingRect.Y, boundingRect.Width, boundingRect.Height, pieStartAngle, pieSpanAngle );
							break;

						case FillShape.Rect:
							path.AddRectangle( boundingRect );
							break;
					}
					Region rsClip = new Region( path );
					g.SetClip( rsClip, System.Drawing.Drawing2D.CombineMode.Intersect );

					// Prep to paint the image into the passed bounding rect
					PointF location = boundingRect.Location;
					SizeF size = boundingRect.Size;
					// An identity color matrix except Matrix33, which scales alpha. For example,
					// transparency 30 multiplies each pixel's alpha by 0.7.
					ColorMatrix matAlpha = new ColorMatrix();
					matAlpha.Matrix00 = 1f;
					matAlpha.Matrix11 = 1f;
					matAlpha.Matrix22 = 1f;
					matAlpha.Matrix33 = (100f-Transparency)/100f;
					matAlpha.Matrix44 = 1f;
					ImageAttributes attrAlpha = new ImageAttributes();
					attrAlpha.SetColorMatrix( matAlpha );

					// Set up image for paining, to handle the transparency they want
					image.MakeTransparent( TransparentColor );

					switch ( Position )
					{
						case PositionEffect.Center :
						{
							// Centers the image at its native size. For example, bounds
							// (0,0,200,100) and an 80x40 image give left 60 and top 30.
							float left = (float)(location.X + size.Width/2 - image.Width/2);
							float top = (float)(location.Y + size.Height/2 - image.Height/2);
							RectangleF recImage = new RectangleF( left, top, (float)image.Width, (float)image.Height );
							// When the image is smaller than the bounds in either direction, the
							// margin outside the image is filled with a fully transparent brush.
							if ( image.Width < size.Width || image.Height < size.Height )
							{
								RectangleF recCanvas = new RectangleF( location, size );
								Region rvTransparent = new Region( recCanvas );
								rvTransparent.Exclude( recImage );
								SolidBrush br = new SolidBrush( Color.Transparent );
								try
								{
									g.FillRegion( br, rvTransparent );
								}
								finally
								{
									if (br != null)
										((IDisposable)br).Dispose();
								}
							}
							// When fully opaque, the image is drawn at float coordinates without
							// attributes. Otherwise it goes through the integer DrawImage
							// overload, with the rectangle rounded by +0.5, so the alpha matrix
							// can be applied.
							if ( Transparency == 0 )
								g.DrawImage( image, left, top, (float)image.Width, (float)image.Height );
							else
							{
								Rectangle rec = new Rectangle( (int)(recImage.X+0.5), (int)(recImage.Y+0.5), (int)(recImage.Width+0.5), (int)(recImage.Height+0.5) );
								g.DrawImage( image, rec, 0, 0, (float)image.Width, (float)image.Height, GraphicsUnit.Pixel, attrAlpha );
							}
							break;
						}
						case PositionEffect.Stretch :
						{
							// Stretch scales the whole bitmap into the bounds, so the aspect ratio
							// follows the bounds, not the image.
							if ( Transparency == 0 )
								g.DrawImage( image, location.X, location.Y, size.Width, size.Height );
							else
							{
								Rectangle rec = new Rectangle( (int)(location.X+0.5), (int)(location.Y+0.5), (int)(size.Width+0.5), (int)(size.Height+0.5) );
								g.DrawImage( image, rec, 0, 0, (float)image.Width, (float)image.Height, GraphicsUnit.Pixel, attrAlpha );
							}
							break;
						}
						case PositionEffect.Tile :
						{
							// Tiles are image-sized but no larger than the bounds. The loops step
							// by one tile and clamp the last row and column to the right and
							// bottom edges. For example, width 250 with a 100-pixel image gives
							// columns at 0, 100 and 200, and the last one is 50 wide.
							float width = image.Width > size.Width ? size.Width : image.Width;
							float height = image.Height > size.Height ? size.Height : image.Height;
							float y = location.Y;
							float b = location.Y + height;
							float x = location.X;
							float r = location.X + width;
							for ( ; y < location.Y + size.Height; y = b, b = y+height < location.Y+size.Height ? y+height : location.Y+size.Height )
							{
								x = location.X;
								r = x+width < location.X+size.Width ? x+width : location.X+size.Width;
								for ( ; x < location.X + size.Width; x = r, r = x+width < location.X+size.Width ? x+width : location.X+size.Width )
								{
									// The source rectangle is the top-left (r-x) by (b-y) pixels
									// of the image, so edge tiles are cropped rather than scaled.
									Rectangle rec = new Rectangle( (int)(x+0.5), (int)(y+0.5), (int)(r-x+0.5), (int)(b-y+0.5) );
									if ( Transparency == 0 )
										g.DrawImage( image, rec, 0, 0, r-x, b-y, GraphicsUnit.Pixel );
									else
										g.DrawImage( image, rec, 0, 0, r-x, b-y, GraphicsUnit.Pixel, attrAlpha );
								}
							}
							break;
						}
					}

					// Restore the clip region
					g.SetClip( savedClip, CombineMode.Replace );
				}
			}
			catch ( Exception )
			{
			}
		}

		private void TextureBackground( Graphics g )
		{
			try
			{
				// Check for issues
				if ( null == textureImage )
				{
					// Like the image painter, a missing texture bitmap gives a solid black fill.
					using ( SolidBrush sb = new SolidBrush( Color.Black ) )
					{
						FillTheShape( g, sb );
					}
					return;
				}
				// MakeTransparent changes the loaded texture bitmap itself, so the key color stays
				// transparent on later paints as well.
				textureImage.MakeTransparent( TransparentColor );
				// When fully opaque, a TextureBrush fills the shape directly, with tiling anchored
				// to the Graphics origin.
				if ( Transparency == 0 )
				{
					using ( TextureBrush tb = new TextureBrush( textureImage ) )
					{
						FillTheShape( g, tb );
					}
				}
				else
				{
					// Create an all-new image, no transparency, draw with texture into that
					// then stamp that image adding in the alpha
					ColorMatrix matAlpha = new ColorMatrix();
					matAlpha.Matrix00 = 1f;
					matAlpha.Matrix11 = 1f;
					matAlpha.Matrix22 = 1f;
					matAlpha.Matrix33 = (100f-Transparency)/100f;
					matAlpha.Matrix44 = 1f;
					using ( ImageAttributes attrAlpha = new ImageAttributes() )
					{
						attrAlpha.SetColorMatrix( matAlpha );
						// Integer bounds for the offscreen bitmap, with width and height rounded
						// up by an extra pixel. For example, bounds (10.3, 20.6, 50, 30) give left
						// 10, top 21, width 51 and height 31.
						int boundLeft = (int)(boundingRect.Location.X+0.5);
						int boundTop = (int)(boundingRect.Location.Y+0.5);
						int boundWidth = (int)(boundingRect.Size.Width+1.5);
						int boundHeight = (int)(boundingRect.Size.Height+1.5);
						// A path fill uses the path's absolute coordinates, so the offscreen
						// bitmap starts at 0,0 and reaches the far edge of the bounds. In the
						// example, that gives 61 by 52 drawn at (0,0).
						if ( FillShape.Path == fillShape )
						{
							boundLeft = 0;
							boundTop = 0;
							boundWidth += (int)(boundingRect.Location.X+0.5);
							boundHeight += (int)(boundingRect.Location.Y+0.5);
						}
						Rectangle shape = new Rectangle( boundLeft, boundTop, boundWidth, boundHeight );
						// The texture is painted fully opaque into this offscreen bitmap, and the
						// whole bitmap is then drawn through the alpha matrix onto the target,
						// giving one uniform transparency.
						Bitmap img = new Bitmap( shape.Width, shape.Height );
						try
						{
							Graphics gr = Graphics.FromImage( img );
							TextureBrush tb = new TextureBrush( textureImage );
							try
							{
								// Rectangle, ellipse and pie shapes are redrawn at the bitmap's
								// origin; a path ignores this rectangle and uses its own
								// coordinates.
								RectangleF drawingShape = new RectangleF( 0, 0, shape.Width, shape.Height );
								FillTheShape( gr, tb, drawingShape );
								// now, blit that img onto our original graphics using the alpha
								g.DrawImage( img, shape, 0, 0, drawingShape.Width, drawingShape.Height, GraphicsUnit.Pixel, attrAlpha );
							}
							finally
							{
								if (tb != null)
									((IDisposable)tb).Dispose();
							}
						}
						finally
						{
							if (img != null)
								((IDisposable)img).Dispose();
						}
					}
				}
			}
			catch ( Exception )
			{
			}
		}

		private void PatternBackground( Graphics g )
		{
			try
			{
				// One alpha is applied to both hatch colors, and shading is applied after it, as
				// in the gradient painter.
				int alpha = ((100-Transparency)*255) / 100;
				Color colorFore = Color.FromArgb( alpha, PatternForegroundColor );
				Color colorBack = Color.FromArgb( alpha, PatternBackgroundColor );
				if ( drawShaded )
				{
					colorFore = DefaultColors.GetShadowColor( colorFore, prop3DShadeAmount );
					colorBack = DefaultColors.GetShadowColor( colorBack, prop3DShadeAmount );
				}

				using ( HatchBrush hb = new System.Drawing.Drawing2D.HatchBrush( PatternStyle, colorFore, colorBack ) )
				{
					FillTheShape( g, hb );
				}
			}
			catch ( Exception )
			{
			}
		}
		#endregion
		#region Paint Helper Functions
		/// <summary>
		/// Fill a shape, based on our settings into the given Graphics object, 
		/// using the given Brush object
		/// </summary>
		/// <param name="g">Graphics object</param>
		/// <param name="brush">Brush to use when filling the shape</param>
		protected void FillTheShape( Graphics g, Brush brush )
		{
			// Uses the bounds recorded by the last Fill call; the texture painter calls the other
			// overload to draw into an offscreen bitmap instead.
			FillTheShape( g, brush, boundingRect );
		}

		/// <summary>
		/// Fill a shape, based on our settings into the given Graphics object, 
		/// using the given Brush object
		/// </summary>
		/// <param name="g">Graphics object</param>
		/// <param name="brush">Brush to use when filling the shape</param>
		/// <param name="boundingRect">The bounding rect to fill into</param>
		protected void FillTheShape( Graphics g, Brush brush, RectangleF boundingRect )
		{
			// Only the Path case ignores the rectangle, because pathToFill carries its own
			// geometry. A fillShape value not listed here draws nothing.
			switch ( fillShape )
			{
				case FillShape.Ellipse :
					g.FillEllipse( brush, boundingRect );
					break;

				case FillShape.Path :
					g.FillPath( brush, pathToFill );
					break;

				case FillShape.Pie :
					g.FillPie( brush, boundingRect.X, boundingRect.Y, boundingRect.Width, boundingRect.Height, pieStartAngle, pieSpanAngle );
					break;

				case FillShape.Rect :
					g.FillRectangle( brush, boundingRect );
					break;
			}
		}
		#endregion
		#region Class Overrides
		/// <summary>
		/// Function for creating a string dump of the background settings (intended for troubleshooting, not functionality reliance).
		/// </summary>
		/// <returns>The string with the background object settings</returns>
		public override string ToString()
		{
			// The output uses an XML-like layout but is not read back anywhere; SerializeToElement
			// is what persists the settings. Only the settings for the current mode are written,
			// followed by the recorded shape state.
			string s = "<Background> <";

			// Set the base parameters
			s = s + "BackgroundType=\"" + this.BackgroundType +"\" ";
			s = s + "Transparency=\"" + Transparency + "\" ";
			s = s + "Shade3DAmount=\"" + Shade3DAmount + "\" ";

			// Save type specif parameters
			switch ( this.BackgroundType )
			{
				case BackgroundType.Simple :
					s = s + "Color=\"" + Color.Name + "\" ";
					break;

				case BackgroundType.Gradient :
					s = s + "GradientEndColor=\"" + GradientEndColor.Name + "\" ";
					s = s + "GradientStartColor=\"" + GradientStartColor.Name + "\" ";
					s = s + "GradientStyle=\"" + this.GradientStyle + "\" ";
					break;

				case BackgroundType.Image :
					s = s + "ImageFIle=\"" + this.ImageFile + "\" ";
					s = s + "Position=\"" + this.Position + "\" ";
					s = s + "TransparentColor=\"" + this.TransparentColor + "\" ";
					break;

				case BackgroundType.Texture :
					s = s + "TransparentColor=\"" + this.TransparentColor + "\" ";
					s = s + "TextureImageFile=\"" + this.TextureImageFile + "\" ";
					break;

				case BackgroundType.Pattern :
					s = s + "PatternBackgroundColor=\"" + this.PatternBackgroundColor.Name + "\" ";
					s = s + "PatternForegroundColor=\"" + this.PatternForegroundColor.Name + "\" ";
					s = s + "PatternStyle=\"" + this.PatternStyle + "\" ";
					break;

				// Unlike the painters, this throw is not caught, so ToString fails for an unknown
				// BackgroundType.
				default :
					throw new System.ArgumentException("Unknown background type property value in Background.ToString().");
			}

			// Save the non-configured parameters (these hold the perm opaque shape, then fill in that shape in meta file)
			s = s + "FillShape=\"" + this.fillShape + "\" ";
			// The path and the bounds are written with their own ToString, so this shows the state
			// from the last Fill call, not geometry that can be read back.
			s = s + "BoundingRect=\"" + this.boundingRect + "\" ";
			s = s + "FillPath=\"" + this.pathToFill + "\" ";
			s = s + "SliceAngle=\"" + this.pieStartAngle + "\" ";
			s = s + "SliceSpan=\"" + this.pieSpanAngle + "\" ";
			s = s + "DrawShaded=\"" + this.drawShaded + "\" ";

			s = s + "/> </Background>";
			return s;
		}
		#endregion

		protected override void SerializeToElement( XmlTextWriter writer, TemplateFlags flags )
		{
			try
			{
				// Every setting is written whatever the mode, with colors as ARGB integers and
				// enums as names. SerializeFromElement reads the elements back in exactly this
				// order, so any change must be made in both places. An exception stops writing
				// partway and is discarded.
				writer.WriteElementString( "backgroundType", this.BackgroundType.ToString() );
				writer.WriteElementString( "transparency", Transparency.ToString() );
				writer.WriteElementString( "color", Color.ToArgb().ToString() );
				writer.WriteElementString( "imageFile", ImageFile );
				writer.WriteElementString( "position", Position.ToString() );
				writer.WriteElementString( "transparentColor", TransparentColor.ToArgb().ToString() );
				writer.WriteElementString( "gradientStyle", GradientStyle.ToString() );
				writer.WriteElementString( "gradientStartColor", GradientStartColor.ToArgb().ToString() );
				writer.WriteElementString( "gradientEndColor", GradientEndColor.ToArgb().ToString() );
				writer.WriteElementString( "textureImageFile", TextureImageFile );
				writer.WriteElementString( "patternStyle", PatternStyle.ToString() );
				writer.WriteElementString( "patternForegroundColor", PatternForegroundColor.ToArgb().ToString() );
				writer.WriteElementString( "patternBackgroundColor", PatternBackgroundColor.ToArgb().ToString() );
				writer.WriteElementString( "shade3DAmount", Shade3DAmount.ToString() );
			}
			catch (Exception)
			{
			}
		}

		protected override void SerializeFromElement( XmlTextReader reader, TemplateFlags flags )
		{
			try
			{
				// Reads in the same order as SerializeToElement writes. Values go through the
				// property setters, so range checks, change events and bitmap loading all take
				// effect. The first failure, such as a bad number or enum name, stops reading;
				// settings read before it stay applied.
				BackgroundType = (BackgroundType)System.Enum.Parse( typeof(BackgroundType), reader.ReadElementString("backgroundType"), true );
				Transparency = System.Convert.ToInt32( reader.ReadElementString("transparency") );
				Color = System.Drawing.Color.FromArgb( System.Convert.ToInt32( reader.ReadElementString("color") ) );
				// A non-empty name loads the bitmap here. If the file cannot be opened, the
				// exception ends deserialization, and the settings read after this point keep
				// their earlier values.
				ImageFile = reader.ReadElementString( "imageFile" );
				Position = (PositionEffect)System.Enum.Parse( typeof(PositionEffect), reader.ReadElementString("position"), true );
				TransparentColor = System.Drawing.Color.FromArgb( System.Convert.ToInt32( reader.ReadElementString("transparentColor") ) );
				GradientStyle = (GradientType)System.Enum.Parse( typeof(GradientType), reader.ReadElementString("gradientStyle"), true );
				GradientStartColor = System.Drawing.Color.FromArgb( System.Convert.ToInt32( reader.ReadElementString("gradientStartColor") ) );
				GradientEndColor = System.Drawing.Color.FromArgb( System.Convert.ToInt32( reader.ReadElementString("gradientEndColor") ) );
				TextureImageFile = reader.ReadElementString( "textureImageFile" );
				PatternStyle = (HatchStyle)System.Enum.Parse( typeof(HatchStyle), reader.ReadElementString("patternStyle"), true );
				PatternForegroundColor = System.Drawing.Color.FromArgb( System.Convert.ToInt32( reader.ReadElementString("patternForegroundColor") ) );
				PatternBackgroundColor = System.Drawing.Color.FromArgb( System.Convert.ToInt32( reader.ReadElementString("patternBackgroundColor") ) );
				Shade3DAmount = System.Convert.ToInt32( reader.ReadElementString("shade3DAmount") );
			}
			catch (Exception)
			{
			}
		}
	}
	#endregion
}
