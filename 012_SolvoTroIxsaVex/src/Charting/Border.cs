/*
 * Holds the settings for one border style and one edge effect around a chart rectangle, draws
 * them, reports how far the effect reaches outside the rectangle, and converts the settings to a
 * string or to and from XML child elements. Paint picks a border method from BorderType, then an
 * effect method from the edge effect field. Each draw method reads the private fields directly and
 * wraps its GDI+ work in a catch that discards exceptions. The TextureImageFile setter loads a
 * bitmap into textureImage, and DrawTextureBorder reads that cached bitmap. SerializeToElement and
 * SerializeFromElement must write and read the same element names in the same order.
 */
namespace SolvoTro.IxsaVex.Charting
{
    using System;
    using System.ComponentModel;
    using System.Drawing;
    using System.Drawing.Drawing2D;
    using System.Windows.Forms;
    using System.Windows.Forms.Design;
    using System.Xml;
    using System.Xml.Serialization;
    using SolvoTro.IxsaVex;

    //--------------------------------------------------------------------------------
    // Class: Border
    //--------------------------------------------------------------------------------
    /// <summary>
	/// Border defines how to draw borders around charts.
	/// </summary>

    [
        Browsable(true),
        TypeConverterAttribute(typeof(SolvoTro.IxsaVex.Charting.BorderConverter)),
        DescriptionAttribute("Expand to see Border Options"),
        CLSCompliant(true)
	]
    public class Border : SolvoTro.IxsaVex.Charting.PropertyObject
    {
        //***********************************************************************
        //*               Border attribute properties
        //***********************************************************************

        [
            Browsable(true),
            DefaultValue(BorderType.NoBorder),
            Category("Border"),
            RefreshProperties(RefreshProperties.All),
            NotifyParentProperty(true),
            Description("Specifies the type border to use.")
        ]
        public BorderType BorderType
        {
            // Changing the border type decides which branch of Paint's first switch runs and which
            // group of attributes ToString writes. The setter raises FireChangedEvent on every
            // assignment, with no equality check and no check that the value is a named
            // BorderType.
            get { return propBorderType; }
            set { propBorderType = value; FireChangedEvent(); }
        }

        /// <summary>
        /// The edge effect is one of the values GetBorderExtent switches on. Its setter raises
        /// FireRedrawChartEvent instead of FireChangedEvent, and so does every distance setter that
        /// GetBorderExtent reads. A value outside the named cases draws nothing in Paint, gives an
        /// extent of 0, and makes ToString throw.
        /// </summary>
        [
            Browsable(true),
            DefaultValue(EdgeEffectType.NoEdgeEffect),
            Category("Border"),
            RefreshProperties(RefreshProperties.All),
            NotifyParentProperty(true),
            Description("Specifies the border edge effect to use.")
        ]
        public EdgeEffectType EdgeEffectType
        {
            get { return propEdgeEffectType; }
            set { propEdgeEffectType = value; FireRedrawChartEvent(); }
        }

        //***********************************************************************
        //*               Single border properties
        //***********************************************************************
        [
            Browsable(true),
            Category("Simple"),
            NotifyParentProperty(true),
            Description("Specifies the color of the border.")
        ]
        public Color SimpleColor
        {
            get { return propSimpleColor; }
            set
            {
                // Assigning an equal color changes nothing and raises no event. Only the RGB part
                // of this color matters when drawing, because DrawSimpleBorder replaces its alpha
                // with one derived from SimpleTransparency.
                if (propSimpleColor != value)
                {
                    propSimpleColor = value;
                    FireChangedEvent();
                }
            }
        }

        /// <summary>
        /// The designer finds this method and ResetSimpleColor by name, and together they take the
        /// place of a DefaultValue attribute. The color is persisted only when it differs from
        /// Black, which is also the field's starting value.
        /// </summary>
        private bool ShouldSerializeSimpleColor()
        {
            return propSimpleColor != Color.Black;
        }

        /// <summary>
        /// Puts back the starting color and always raises the change event, even if the color was
        /// already Black.
        /// </summary>
        private void ResetSimpleColor()
        {
            propSimpleColor = Color.Black;
            FireChangedEvent();
        }

        /// <summary>
        /// The width is both the pen width and the inset DrawSimpleBorder uses to keep the stroke
        /// inside the element. No range is enforced here, so whatever the Pen constructor or
        /// DrawRectangle does with an unusual width happens inside DrawSimpleBorder's catch.
        /// </summary>
        [
            Browsable(true),
            DefaultValue(1),
            Category("Simple"),
            NotifyParentProperty(true),
            Description("Determines the width of the border.")
        ]
        public int SimpleWidth
        {
            get { return propSimpleWidth; }
            set
            {
                if (propSimpleWidth != value)
                {
                    propSimpleWidth = value;
                    FireChangedEvent();
                }
            }
        }

        /// <summary>
        /// The accepted range is 0 to 100 inclusive. DrawSimpleBorder turns the value into an
        /// alpha: 25 gives (75 * 255) / 100 = 191, 0 gives 255 (opaque) and 100 gives 0.
        /// </summary>
        [
            Browsable(true),
            DefaultValue(0),
            Category("Simple"),
            NotifyParentProperty(true),
            Description("Specifies the transparency of the border (0-100%) where 0 is opaque and 100 is completely transparent.")
        ]
        public int SimpleTransparency
        {
            get { return propSimpleTransparency; }
            set
            {
                // The range check runs before the field is touched, so a rejected value leaves the
                // previous transparency in place and raises no event.
                if ((value < 0) || (value > 100))
                {
                    throw new ArgumentOutOfRangeException("Invalid Transparency value passed to Border's set transparency.");
                }
                if (propSimpleTransparency != value)
                {
                    propSimpleTransparency = value;
                    FireChangedEvent();
                }
            }
        }

        //***********************************************************************
        //*               Texture border properties
        //***********************************************************************
        [
            Browsable(true),
            DefaultValue(""),
            Editor(typeof(FileNameEditor), typeof(System.Drawing.Design.UITypeEditor)),
            Category("Texture"),
            NotifyParentProperty(true),
            Description("Specifies the border texture image file.")
        ]
        public string TextureImageFile
        {
            get { return propTextureImageFile; }
            set
            {
                // Only the path strings are compared, so assigning the same name again does not
                // reload the bitmap, even if the file on disk has changed.
                if (propTextureImageFile != value)
                {
                    propTextureImageFile = value;
                    // The bitmap is loaded here, not at paint time, and cached for
                    // DrawTextureBorder. A null or empty name clears the image. The field is
                    // assigned first, so if the Bitmap constructor throws, for example on a
                    // missing file, the new name is kept, textureImage keeps its previous bitmap,
                    // no event fires and the exception reaches the caller. SerializeFromElement
                    // catches that case.
                    textureImage = string.IsNullOrEmpty(propTextureImageFile) ? null : new Bitmap(propTextureImageFile);
                    FireChangedEvent();
                }
            }
        }

        /// <summary>
        /// Returns true only for a non-empty file name. With the "" initializer it stays false
        /// until a file is chosen.
        /// </summary>
        private bool ShouldSerializeTextureImage()
        {
            if (propTextureImageFile.Length == 0)
            {
                return false;
            }
            else
            {
                return true;
            }
        }

        /// <summary>
        /// Clears the name and the cached bitmap directly instead of going through the setter, so
        /// no file is opened, and then raises the change event.
        /// </summary>
        private void ResetTextureImage()
        {
            propTextureImageFile = "";
            textureImage = null;
            FireChangedEvent();
        }

        /// <summary>
        /// Used as pen width and inset in DrawTextureBorder in the same way SimpleWidth is used for
        /// the simple border. It is also used when no image is loaded and a black line is drawn
        /// instead.
        /// </summary>
        [
            Browsable(true),
            DefaultValue(3),
            Category("Texture"),
            NotifyParentProperty(true),
            Description("Determines the width used for texture borders.")
        ]
        public int TextureWidth
        {
            get { return propTextureWidth; }
            set
            {
                if (propTextureWidth != value)
                {
                    propTextureWidth = value;
                    FireChangedEvent();
                }
            }
        }


        //***********************************************************************
        //*               Drop shadow border properties
        //***********************************************************************
        [
            Browsable(true),
            Category("DropShadow"),
            NotifyParentProperty(true),
            Description("Determines the color used for the drop shadow.")
        ]
        public Color DropShadowColor
        {
            get { return propDropShadowColor; }
            set
            {
                // This setter, like the setters of the other shadow, edge and fade colors, raises
                // the change event on every assignment, even of an equal color. SimpleColor's
                // setter does not.
                propDropShadowColor = value;
                FireChangedEvent();
            }
        }

        /// <summary>
        /// The color is persisted only when it differs from DimGray, the field's starting value,
        /// which ResetDropShadowColor restores.
        /// </summary>
        private bool ShouldSerializeDropShadowColor()
        {
            return propDropShadowColor != Color.DimGray;
        }

        private void ResetDropShadowColor()
        {
            propDropShadowColor = Color.DimGray;
            FireChangedEvent();
        }

        /// <summary>
        /// The accepted range is 0 to 100 inclusive; other values throw and leave the field
        /// unchanged. The default of 60 becomes an alpha of (40 * 255) / 100 = 102 in
        /// DrawDropShadow.
        /// </summary>
        [
            Browsable(true),
            DefaultValue(60),
            Category("DropShadow"),
            NotifyParentProperty(true),
            Description("Specifies the amount of transparency to use for the drop shadow, where 0 is opaque and 100 is completely transparent..")
        ]
        public int ShadowTransparency
        {
            get { return propShadowTransparency; }
            set
            {
                if ((value < 0) || (value > 100))
                {
                    throw new ArgumentOutOfRangeException("Invalid Transparency value passed to Border's DropShadow set transparency.");
                }
                if (propShadowTransparency != value)
                {
                    propShadowTransparency = value;
                    FireChangedEvent();
                }
            }
        }

        /// <summary>
        /// One value serves as both the offset and the thickness of the two shadow strips, and it
        /// is the amount GetBorderExtent reports for DropShadow. There is no range check.
        /// </summary>
        [
            Browsable(true),
            DefaultValue(10),
            Category("DropShadow"),
            NotifyParentProperty(true),
            Description("Specifies how far the shadow extends from the visual element it is associated with.")
        ]
        public int ShadowDistance
        {
            get { return propShadowDistance; }
            set { propShadowDistance = value; FireRedrawChartEvent(); }
        }

        //***********************************************************************
        //*               Gradient drop shadow border properties
        //***********************************************************************
        [
            Browsable(true),
            Category("GradientDropShadow"),
            NotifyParentProperty(true),
            Description("Specifies the color to use for the gradient drop shadow.")
        ]
        public Color GradientDropShadowColor
        {
            get { return propGradientDropShadowColor; }
            set
            {
                // This color is the opaque end of every gradient in DrawGradientDropShadow. Its
                // own alpha is used as is, since no transparency property applies to this effect.
                propGradientDropShadowColor = value;
                FireChangedEvent();
            }
        }

        /// <summary>
        /// The color is persisted only when it differs from Black.
        /// </summary>
        private bool ShouldSerializeGradientDropShadowColor()
        {
            return propGradientDropShadowColor != Color.Black;
        }

        private void ResetGradientDropShadowColor()
        {
            propGradientDropShadowColor = Color.Black;
            FireChangedEvent();
        }

        /// <summary>
        /// Every coordinate in DrawGradientDropShadow is derived from this value, d. The shadow
        /// starts d below the top and d right of the left edge and reaches d past the right and
        /// bottom edges. GetBorderExtent reports d for this effect.
        /// </summary>
        [
            Browsable(true),
            DefaultValue(10),
            Category("GradientDropShadow"),
            NotifyParentProperty(true),
            Description("Specifies how far the gradient shadow extends from the visual element it is associated with.")
        ]
        public int GradientShadowDistance
        {
            get { return propGradientShadowDistance; }
            set { propGradientShadowDistance = value; FireRedrawChartEvent(); }
        }

        //***********************************************************************
        //*               Raised/Lowered border properties
        //***********************************************************************
        [
            Browsable(true),
            DefaultValue(5),
            Category("Raised/Lowered"),
            NotifyParentProperty(true),
            Description("Specifies the amount to raise (or lower) the edge.")
        ]
        public int RaisedLoweredEdgeAmount
        {
            // This is the thickness of the band DrawRaisedLoweredEffect paints outside all four
            // sides, and the extent GetBorderExtent reports for both Raised and Lowered.
            get { return propRaisedLoweredEdgeAmount; }
            set { propRaisedLoweredEdgeAmount = value; FireRedrawChartEvent(); }
        }

        [
            Browsable(true),
            Category("Raised/Lowered"),
            NotifyParentProperty(true),
            Description("Specifies the color to lighten and darken for the edge.")
        ]
        public Color RaisedLoweredColor
        {
            get { return propRaisedLoweredColor; }
            set
            {
                // The base color from which DrawRaised and DrawLowered get a lighter shade and a
                // shadow shade through DefaultColors. The two shades swap sides between the two
                // effects.
                propRaisedLoweredColor = value;
                FireChangedEvent();
            }
        }

        /// <summary>
        /// The color is persisted only when it differs from Gray.
        /// </summary>
        private bool ShouldSerializeRaisedLoweredColor()
        {
            return propRaisedLoweredColor != Color.Gray;
        }

        private void ResetRaisedLoweredColor()
        {
            propRaisedLoweredColor = Color.Gray;
            FireChangedEvent();
        }

        [
            Browsable(true),
            DefaultValue(0),
            Category("Raised/Lowered"),
            NotifyParentProperty(true),
            Description("Specifies the amount of transparency to use for the raised/lowered effect, where 0 is opaque and 100 is completely transparent..")
        ]
        public int RaisedLoweredTransparency
        {
            get { return propRaisedLoweredTransparency; }
            set
            {
                // The accepted range is 0 to 100 inclusive. The resulting alpha replaces the alpha
                // of both derived shades, so the light side and the dark side are equally
                // transparent.
                if ((value < 0) || (value > 100))
                {
                    throw new ArgumentOutOfRangeException("Invalid Transparency value passed to Border's RaisedLowered set transparency.");
                }
                if (propRaisedLoweredTransparency != value)
                {
                    propRaisedLoweredTransparency = value;
                    FireChangedEvent();
                }
            }
        }

        //***********************************************************************
        //*               Faded border properties
        //***********************************************************************
        [
            Browsable(true),
            DefaultValue(25),
            Category("Faded"),
            NotifyParentProperty(true),
            Description("Specifies the distance to fade the edge.")
        ]
        public int FadedEdgeDistance
        {
            // The width of each of DrawFade's four trapezoids, and the extent GetBorderExtent
            // reports for Fade.
            get { return propFadedEdgeDistance; }
            set { propFadedEdgeDistance = value; FireRedrawChartEvent(); }
        }

        [
            Browsable(true),
            Category("Faded"),
            NotifyParentProperty(true),
            Description("Specifies the color to fade from.")
        ]
        public Color FadedEdgeColor
        {
            get { return propFadedEdgeColor; }
            set
            {
                // The color at the element's edge from which each of DrawFade's gradients runs out
                // to fully transparent.
                propFadedEdgeColor = value;
                FireChangedEvent();
            }
        }

        /// <summary>
        /// The color is persisted only when it differs from White.
        /// </summary>
        private bool ShouldSerializeFadedEdgeColor()
        {
            return propFadedEdgeColor != Color.White;
        }

        private void ResetFadedEdgeColor()
        {
            propFadedEdgeColor = Color.White;
            FireChangedEvent();
        }

        //***********************************************************************
        //*               Private variables
        //***********************************************************************
        private BorderType propBorderType = BorderType.NoBorder;
        /// <summary>
        /// Each initializer here and above matches its property's DefaultValue attribute or
        /// ShouldSerialize comparison, so a new Border starts with the values the designer treats
        /// as defaults.
        /// </summary>
        private EdgeEffectType propEdgeEffectType = EdgeEffectType.NoEdgeEffect;
        // Simple
        private Color propSimpleColor = Color.Black;
        private int propSimpleWidth = 1;
        /// <summary>
        /// The transparency fields stay within 0 to 100 because their setters reject anything else;
        /// the starting values 0 and 60 are inside that range.
        /// </summary>
        private int propSimpleTransparency = 0;
        // Texture
        private string propTextureImageFile = "";
        private int propTextureWidth = 3;
        // Drop shadow
        private Color propDropShadowColor = Color.DimGray;
        private int propShadowTransparency = 60;
        private int propShadowDistance = 10;
        // Gradient drop shadow
        private Color propGradientDropShadowColor = Color.Black;
        private int propGradientShadowDistance = 10;
        // Raised/Lowered
        private int propRaisedLoweredEdgeAmount = 5;
        private Color propRaisedLoweredColor = Color.Gray;
        private int propRaisedLoweredTransparency = 0;
        // Faded
        private int propFadedEdgeDistance = 25;
        private Color propFadedEdgeColor = Color.White;
        // Internal variables
        internal Bitmap textureImage = null;

        //***********************************************************************
        //*               Constructor
        //***********************************************************************
        /// <summary>
        /// Constructor for the border object.
        /// </summary>
        public Border()
        {
        }

        //---------------------------------------------------------------------
        // Method: Paint
        //---------------------------------------------------------------------
        /// <summary>
		/// Draws the element border.
		/// </summary>
		/// <param name="e">Paint event arguments used to draw this element</param>
        /// <param name="location">Point where element is to be drawn</param>
        /// <param name="size">Size where element is to be drawn</param>
        public void Paint(PaintEventArgs e, PointF location, SizeF size)
        {
            //---------------------------------------------------------------------
            // Draw the border
            //---------------------------------------------------------------------
            switch (BorderType)
            {
                // Only one border style is drawn. Simple and Texture both keep the stroke inside
                // the location and size rectangle. A value not listed matches no case and draws
                // nothing.
                case BorderType.Simple:
                    DrawSimpleBorder(e, location, size);
                    break;
                case BorderType.Texture:
                    DrawTextureBorder(e, location, size);
                    break;
                case BorderType.NoBorder:
                    break;
            }

            //---------------------------------------------------------------------
            // Draw the edge effect
            //---------------------------------------------------------------------
            switch (propEdgeEffectType)
            {
                // The edge effect is drawn after the border. Each effect method fills shapes
                // outside the rectangle, reaching as far as GetBorderExtent reports for that
                // effect.
                case EdgeEffectType.DropShadow:
                    DrawDropShadow(e, location, size);
                    break;
                case EdgeEffectType.GradientDropShadow:
                    DrawGradientDropShadow(e, location, size);
                    break;
                case EdgeEffectType.Raised:
                    DrawRaised(e, location, size);
                    break;
                case EdgeEffectType.Lowered:
                    DrawLowered(e, location, size);
                    break;
                case EdgeEffectType.Fade:
                    DrawFade(e, location, size);
                    break;
                case EdgeEffectType.NoEdgeEffect:
                    break;
            }
        }

        //---------------------------------------------------------------------
        // Method: DrawSimpleBorder
        //---------------------------------------------------------------------
        /// <summary>
		/// Draws a single line border.
		/// </summary>
        protected void DrawSimpleBorder(PaintEventArgs e, PointF location, SizeF size)
        {
            // Any exception raised while drawing is caught and discarded. A failed draw leaves
            // this border undrawn, and Paint still goes on to the edge effect.
            try
            {
                Graphics g = e.Graphics;
                // Integer arithmetic maps transparency to alpha; for example 40 gives (60 * 255) /
                // 100 = 153.
                int alpha = ((100 - propSimpleTransparency) * 255) / 100;
                // FromArgb(alpha, color) keeps the red, green and blue of SimpleColor and replaces
                // only its alpha.
                Color myColor = Color.FromArgb(alpha, propSimpleColor);
                using (Pen borderPen = new Pen(myColor, (float)propSimpleWidth))
                {
                    // The pen is centred on the rectangle's outline, so insetting by half the
                    // width keeps the stroke inside the element. With location (0,0), size 100x50
                    // and width 4, the rectangle is (2, 2, 95.5, 45.5). Its left stroke covers x 0
                    // to 4, and its right stroke covers x 95.5 to 99.5.
                    g.DrawRectangle(borderPen, location.X + (float)propSimpleWidth / 2.0f, location.Y + (float)propSimpleWidth / 2.0f, size.Width - propSimpleWidth - .5f, size.Height - propSimpleWidth - .5f);
                }
            }
            catch (Exception)
            {
            }
        }

        //---------------------------------------------------------------------
        // Method: DrawTextureBorder
        //---------------------------------------------------------------------
        /// <summary>
		/// Draws a border using an image.
		/// </summary>
        protected void DrawTextureBorder(PaintEventArgs e, PointF location, SizeF size)
        {
            try
            {
                Graphics g = e.Graphics;
                // See if there is an image
                if (textureImage == null)
                {
                    // Draw a simple box
                    using (Pen myPen = new Pen(Color.Black, propTextureWidth))
                    {
                        // Without a loaded image, the border falls back to an opaque black line of
                        // TextureWidth, placed with the same half-width inset as DrawSimpleBorder.
                        g.DrawRectangle(myPen, location.X + (float)propTextureWidth / 2.0f, location.Y + (float)propTextureWidth / 2.0f, size.Width - propTextureWidth - .5f, size.Height - propTextureWidth - .5f);
                    }
                }
                else
                {
                    // Draw image border
                    using (TextureBrush brush = new TextureBrush(textureImage))
                    {
                        // The TextureBrush tiles the cached bitmap, so the image repeats along all
                        // four sides of the stroke. The brush and pen are disposed after each
                        // paint, while textureImage stays cached for the next one.
                        using (Pen myPen = new Pen(brush, (float)propTextureWidth))
                        {
                            // Same inset geometry as the fallback line above, so the image border
                            // and the plain line occupy the same pixels.
                            g.DrawRectangle(myPen, location.X + (float)propTextureWidth / 2.0f, location.Y + (float)propTextureWidth / 2.0f, size.Width - propTextureWidth - .5f, size.Height - propTextureWidth - .5f);
                        }
                    }
                }
            }
            catch (Exception)
            {
            }
        }
        //---------------------------------------------------------------------
        // Method: DrawDropShadow
        //---------------------------------------------------------------------
        /// <summary>
		/// Draws a drop shadow effect.
		/// </summary>
        protected void DrawDropShadow(PaintEventArgs e, PointF location, SizeF size)
        {
            try
            {
                // The vertical strip sits against the right edge and is shifted down by the
                // distance d. With location (10,10), size 100x50 and d = 10, it is (110, 20, 10,
                // 50), covering y 20 to 70, which includes the bottom-right corner square.
                RectangleF verticalShadowRectangle = new RectangleF(location.X + size.Width, location.Y + propShadowDistance, propShadowDistance, size.Height);
                // The horizontal strip starts d from the left and stops at the right edge x = 110,
                // where the vertical strip begins. In the same example it is (20, 60, 90, 10), so
                // the two strips meet without overlapping and the corner is not blended twice.
                RectangleF horizontalShadowRectangle = new RectangleF(location.X + propShadowDistance, location.Y + size.Height, size.Width - propShadowDistance, propShadowDistance);
                Graphics g = e.Graphics;
                // Same transparency-to-alpha mapping as the other effects; the default 60 gives an
                // alpha of 102.
                int alpha = ((100 - propShadowTransparency) * 255) / 100;
                Color shadowColor = Color.FromArgb(alpha, propDropShadowColor);
                using (SolidBrush shadowBrush = new SolidBrush(shadowColor))
                {
                    // Both strips are filled with one brush, so they share one color and one
                    // alpha.
                    g.FillRectangle(shadowBrush, verticalShadowRectangle);
                    g.FillRectangle(shadowBrush, horizontalShadowRectangle);
                }
            }
            catch (Exception)
            {
            }
        }

        //---------------------------------------------------------------------
        // Method: DrawGradientDropShadow
        //---------------------------------------------------------------------
        /// <summary>
		/// Draws a shadown that gets lighter as it extends from the edge.
		/// </summary>
        protected void DrawGradientDropShadow(PaintEventArgs e, PointF location, SizeF size)
        {
            try
            {
                Graphics g = e.Graphics;
                // One path is reused for all four pieces. Each piece gets its own gradient brush,
                // and Reset clears the previous figure before the next one is built.
                GraphicsPath particularRectShape = new GraphicsPath();
                //-----------------------
                // Do top-right
                //-----------------------
                particularRectShape.StartFigure();
                // The top-right piece is a triangle at (X+W, Y+d), (X+W+d, Y+d) and (X+W, Y+2d).
                // With location (0,0), size 100x50 and d = 10, that is (100,10), (110,10) and
                // (100,20).
                particularRectShape.AddLine(location.X + size.Width, location.Y + propGradientShadowDistance, location.X + size.Width + propGradientShadowDistance, location.Y + propGradientShadowDistance);
                particularRectShape.AddLine(location.X + size.Width + propGradientShadowDistance, location.Y + propGradientShadowDistance, location.X + size.Width, location.Y + 2 * propGradientShadowDistance);
                particularRectShape.CloseFigure();

                // This gradient is vertical. It is fully colored at Y+2d, where the right piece
                // begins, and transparent at Y+d-1, so the triangle fades upward. The extra pixel
                // keeps the whole triangle inside the gradient's span.
                PointF startPoint = new PointF(location.X + size.Width, location.Y + 2 * propGradientShadowDistance);
                PointF endPoint = new PointF(location.X + size.Width, location.Y + propGradientShadowDistance - 1);
                using (LinearGradientBrush particularGradientBrush = new LinearGradientBrush(startPoint, endPoint, propGradientDropShadowColor, Color.Transparent))
                {
                    g.FillPath(particularGradientBrush, particularRectShape);
                }

                //-----------------------
                // Do right
                //-----------------------
                particularRectShape.Reset();
                particularRectShape.StartFigure();
                // The right piece is a quadrilateral: in the example, (100,20), (110,10), (110,60)
                // and (100,50). It shares its upper diagonal with the triangle and its lower
                // diagonal with the bottom piece, so the pieces meet on mitred edges.
                particularRectShape.AddLine(location.X + size.Width, location.Y + 2 * propGradientShadowDistance, location.X + size.Width + propGradientShadowDistance, location.Y + propGradientShadowDistance);
                particularRectShape.AddLine(location.X + size.Width + propGradientShadowDistance, location.Y + propGradientShadowDistance, location.X + size.Width + propGradientShadowDistance, location.Y + size.Height + propGradientShadowDistance);
                particularRectShape.AddLine(location.X + size.Width + propGradientShadowDistance, location.Y + size.Height + propGradientShadowDistance, location.X + size.Width, location.Y + size.Height);
                particularRectShape.CloseFigure();

                // This gradient is horizontal. It starts one pixel inside the right edge with the
                // full color and reaches transparency d pixels outside.
                startPoint.X = location.X + size.Width - 1;
                startPoint.Y = location.Y;
                endPoint.X = location.X + size.Width + propGradientShadowDistance;
                endPoint.Y = location.Y;
                using (LinearGradientBrush particularGradientBrush = new LinearGradientBrush(startPoint, endPoint, propGradientDropShadowColor, Color.Transparent))
                {
                    g.FillPath(particularGradientBrush, particularRectShape);
                }

                //-----------------------
                // Do bottom
                //-----------------------
                particularRectShape.Reset();
                particularRectShape.StartFigure();
                // The bottom piece in the example is (20,50), (100,50), (110,60) and (10,60). It
                // starts 2d from the left edge and meets the right piece on the diagonal from
                // (100,50) to (110,60).
                particularRectShape.AddLine(location.X + 2 * propGradientShadowDistance, location.Y + size.Height, location.X + size.Width, location.Y + size.Height);
                particularRectShape.AddLine(location.X + size.Width, location.Y + size.Height, location.X + size.Width + propGradientShadowDistance, location.Y + size.Height + propGradientShadowDistance);
                particularRectShape.AddLine(location.X + size.Width + propGradientShadowDistance, location.Y + size.Height + propGradientShadowDistance, location.X + propGradientShadowDistance, location.Y + size.Height + propGradientShadowDistance);
                particularRectShape.CloseFigure();

                // This gradient is vertical. It starts one pixel above the bottom edge and fades
                // to transparent d pixels below it.
                startPoint.X = location.X + size.Width;
                startPoint.Y = location.Y + size.Height - 1;
                endPoint.X = location.X + size.Width;
                endPoint.Y = location.Y + size.Height + propGradientShadowDistance;
                using (LinearGradientBrush particularGradientBrush = new LinearGradientBrush(startPoint, endPoint, propGradientDropShadowColor, Color.Transparent))
                {
                    g.FillPath(particularGradientBrush, particularRectShape);
                }

                //-----------------------
                // Do bottom-left
                //-----------------------
                particularRectShape.Reset();
                particularRectShape.StartFigure();
                // The bottom-left triangle in the example is (10,50), (20,50) and (10,60). It
                // closes the shadow's starting end and shares its diagonal with the bottom piece.
                particularRectShape.AddLine(location.X + propGradientShadowDistance, location.Y + size.Height, location.X + 2 * propGradientShadowDistance, location.Y + size.Height);
                particularRectShape.AddLine(location.X + 2 * propGradientShadowDistance, location.Y + size.Height, location.X + propGradientShadowDistance, location.Y + size.Height + propGradientShadowDistance);
                particularRectShape.CloseFigure();

                // This gradient runs leftward from X+2d to X+d-1, so the triangle fades toward the
                // left. It mirrors the top-right triangle, which fades upward.
                startPoint.X = location.X + 2 * propGradientShadowDistance;
                startPoint.Y = location.Y + size.Height;
                endPoint.X = location.X + propGradientShadowDistance - 1;
                endPoint.Y = location.Y + size.Height;
                using (LinearGradientBrush particularGradientBrush = new LinearGradientBrush(startPoint, endPoint, propGradientDropShadowColor, Color.Transparent))
                {
                    g.FillPath(particularGradientBrush, particularRectShape);
                }
            }
            catch (Exception)
            {
            }
        }

        //---------------------------------------------------------------------
        // Method: DrawRaised
        //---------------------------------------------------------------------
        /// <summary>
		/// Draws a raised effect.
		/// </summary>
        protected void DrawRaised(PaintEventArgs e, PointF location, SizeF size)
        {
            try
            {
                Graphics g = e.Graphics;
                // The transparency-to-alpha mapping is shared with DrawLowered and is applied to
                // both shades.
                int alpha = ((100 - propRaisedLoweredTransparency) * 255) / 100;
                // For a raised look, the upper-left band gets the lighter shade and the
                // lower-right band gets the shadow shade.
                Color upperLeftColor = Color.FromArgb(alpha, DefaultColors.GetLighterColor(propRaisedLoweredColor));
                Color lowerRightColor = Color.FromArgb(alpha, DefaultColors.GetShadowColor(propRaisedLoweredColor));
                DrawRaisedLoweredEffect(g, location, size, upperLeftColor, lowerRightColor);
            }
            catch (Exception)
            {
            }
        }

        //---------------------------------------------------------------------
        // Method: DrawLowered
        //---------------------------------------------------------------------
        /// <summary>
		/// Draws a lowered effect.
		/// </summary>
        protected void DrawLowered(PaintEventArgs e, PointF location, SizeF size)
        {
            try
            {
                Graphics g = e.Graphics;
                int alpha = ((100 - propRaisedLoweredTransparency) * 255) / 100;
                // DrawLowered uses the same two shades as DrawRaised with their sides swapped, so
                // the shadow falls on the upper-left and the element looks sunken.
                Color upperLeftColor = Color.FromArgb(alpha, DefaultColors.GetShadowColor(propRaisedLoweredColor));
                Color lowerRightColor = Color.FromArgb(alpha, DefaultColors.GetLighterColor(propRaisedLoweredColor));
                DrawRaisedLoweredEffect(g, location, size, upperLeftColor, lowerRightColor);
            }
            catch (Exception)
            {
            }
        }

        //---------------------------------------------------------------------
        // Method: DrawRaisedLoweredEffect
        //---------------------------------------------------------------------
        /// <summary>
        /// This method is used by both DrawRaised and DrawLowered to create
        /// raised or lowered edge effects.
        /// </summary>
        protected void DrawRaisedLoweredEffect(Graphics g, PointF location, SizeF size, Color upperLeftColor, Color lowerRightColor)
        {

            // This method has no catch of its own, so an exception here goes to the catch in
            // DrawRaised or DrawLowered.
            using (GraphicsPath particularRectShape = new GraphicsPath())
            {
                particularRectShape.StartFigure();
                // The first figure is an L-shaped band along the left and top, outside the
                // element. With location (10,10), size 100x50 and a = 5, its corners are (10,10),
                // (10,60), (5,65), (5,5), (115,5) and (110,10).
                particularRectShape.AddLine(location.X, location.Y, location.X, location.Y + size.Height);
                particularRectShape.AddLine(location.X, location.Y + size.Height, location.X - propRaisedLoweredEdgeAmount, location.Y + size.Height + propRaisedLoweredEdgeAmount);
                particularRectShape.AddLine(location.X - propRaisedLoweredEdgeAmount, location.Y + size.Height + propRaisedLoweredEdgeAmount, location.X - propRaisedLoweredEdgeAmount, location.Y - propRaisedLoweredEdgeAmount);
                particularRectShape.AddLine(location.X - propRaisedLoweredEdgeAmount, location.Y - propRaisedLoweredEdgeAmount, location.X + size.Width + propRaisedLoweredEdgeAmount, location.Y - propRaisedLoweredEdgeAmount);
                particularRectShape.AddLine(location.X + size.Width + propRaisedLoweredEdgeAmount, location.Y - propRaisedLoweredEdgeAmount, location.X + size.Width, location.Y);
                particularRectShape.CloseFigure();

                using (SolidBrush particularBrush = new SolidBrush(upperLeftColor))
                {
                    g.FillPath(particularBrush, particularRectShape);
                }

                // The path is cleared so the same object can hold the second band.
                particularRectShape.Reset();
                particularRectShape.StartFigure();
                // The second figure is the matching band along the right and bottom. In the
                // example its corners are (110,10), (110,60), (10,60), (5,65), (115,65) and
                // (115,5). The two bands meet on the diagonals at the bottom-left and top-right
                // corners and together form a frame a pixels wide.
                particularRectShape.AddLine(location.X + size.Width, location.Y, location.X + size.Width, location.Y + size.Height);
                particularRectShape.AddLine(location.X + size.Width, location.Y + size.Height, location.X, location.Y + size.Height);
                particularRectShape.AddLine(location.X, location.Y + size.Height, location.X - propRaisedLoweredEdgeAmount, location.Y + size.Height + propRaisedLoweredEdgeAmount);
                particularRectShape.AddLine(location.X - propRaisedLoweredEdgeAmount, location.Y + size.Height + propRaisedLoweredEdgeAmount, location.X + size.Width + propRaisedLoweredEdgeAmount, location.Y + size.Height + propRaisedLoweredEdgeAmount);
                particularRectShape.AddLine(location.X + size.Width + propRaisedLoweredEdgeAmount, location.Y + size.Height + propRaisedLoweredEdgeAmount, location.X + size.Width + propRaisedLoweredEdgeAmount, location.Y - propRaisedLoweredEdgeAmount);
                particularRectShape.CloseFigure();

                // The lower-right band is filled second, so wherever it shares an edge with the
                // first band, it is drawn on top.
                using (SolidBrush particularBrush = new SolidBrush(lowerRightColor))
                {
                    g.FillPath(particularBrush, particularRectShape);
                }
            }
        }

        //---------------------------------------------------------------------
        // Method: DrawFade
        //---------------------------------------------------------------------
        /// <summary>
		/// Draws a fade effect.
		/// </summary>
        protected void DrawFade(PaintEventArgs e, PointF location, SizeF size)
        {
            try
            { 
                Graphics g = e.Graphics;
                // One path is reused for the four sides, with Reset between them. Each side is a
                // trapezoid whose slanted ends meet the neighbouring sides on the corner
                // diagonals.
                GraphicsPath particularRectShape = new GraphicsPath();
                //-----------------------
                // Do top
                //-----------------------
                particularRectShape.StartFigure();
                // The top trapezoid runs along the top edge and reaches f pixels above it. With
                // location (30,30), size 100x50 and f = 25, its corners are (130,30), (155,5),
                // (5,5) and (30,30).
                particularRectShape.AddLine(location.X + size.Width, location.Y, location.X + size.Width + propFadedEdgeDistance, location.Y - propFadedEdgeDistance);
                particularRectShape.AddLine(location.X + size.Width + propFadedEdgeDistance, location.Y - propFadedEdgeDistance, location.X - propFadedEdgeDistance, location.Y - propFadedEdgeDistance);
                particularRectShape.AddLine(location.X - propFadedEdgeDistance, location.Y - propFadedEdgeDistance, location.X, location.Y);
                particularRectShape.CloseFigure();

                // This gradient is vertical. The full color sits on the top edge and becomes
                // transparent at Y-f-1, one pixel beyond the trapezoid's outer edge.
                PointF startPoint = new PointF(location.X, location.Y);
                PointF endPoint = new PointF(location.X, location.Y - propFadedEdgeDistance - 1);
                using (LinearGradientBrush particularGradientBrush = new LinearGradientBrush(startPoint, endPoint, propFadedEdgeColor, Color.Transparent))
                {
                    g.FillPath(particularGradientBrush, particularRectShape);
                }

                //-----------------------
                // Do right
                //-----------------------
                particularRectShape.Reset();
                particularRectShape.StartFigure();
                // The right trapezoid in the example is (130,30), (155,5), (155,105) and (130,80).
                particularRectShape.AddLine(location.X + size.Width, location.Y, location.X + size.Width + propFadedEdgeDistance, location.Y - propFadedEdgeDistance);
                particularRectShape.AddLine(location.X + size.Width + propFadedEdgeDistance, location.Y - propFadedEdgeDistance, location.X + size.Width + propFadedEdgeDistance, location.Y + size.Height + propFadedEdgeDistance);
                particularRectShape.AddLine(location.X + size.Width + propFadedEdgeDistance, location.Y + size.Height + propFadedEdgeDistance, location.X + size.Width, location.Y + size.Height);
                particularRectShape.CloseFigure();

                // This gradient is horizontal. It starts one pixel inside the right edge and
                // becomes transparent f pixels outside it.
                startPoint.X = location.X + size.Width - 1;
                startPoint.Y = location.Y;
                endPoint.X = location.X + size.Width + propFadedEdgeDistance;
                endPoint.Y = location.Y;
                using (LinearGradientBrush particularGradientBrush = new LinearGradientBrush(startPoint, endPoint, propFadedEdgeColor, Color.Transparent))
                {
                    g.FillPath(particularGradientBrush, particularRectShape);
                }

                //-----------------------
                // Do bottom
                //-----------------------
                particularRectShape.Reset();
                particularRectShape.StartFigure();
                // The bottom trapezoid in the example is (130,80), (155,105), (5,105) and (30,80).
                particularRectShape.AddLine(location.X + size.Width, location.Y + size.Height, location.X + size.Width + propFadedEdgeDistance, location.Y + size.Height + propFadedEdgeDistance);
                particularRectShape.AddLine(location.X + size.Width + propFadedEdgeDistance, location.Y + size.Height + propFadedEdgeDistance, location.X - propFadedEdgeDistance, location.Y + size.Height + propFadedEdgeDistance);
                particularRectShape.AddLine(location.X - propFadedEdgeDistance, location.Y + size.Height + propFadedEdgeDistance, location.X, location.Y + size.Height);
                particularRectShape.CloseFigure();

                // This gradient is vertical. It starts one pixel above the bottom edge and fades
                // downward over f pixels.
                startPoint.X = location.X + size.Width;
                startPoint.Y = location.Y + size.Height - 1;
                endPoint.X = location.X + size.Width;
                endPoint.Y = location.Y + size.Height + propFadedEdgeDistance;
                using (LinearGradientBrush particularGradientBrush = new LinearGradientBrush(startPoint, endPoint, propFadedEdgeColor, Color.Transparent))
                {
                    g.FillPath(particularGradientBrush, particularRectShape);
                }

                //-----------------------
                // Do left
                //-----------------------
                particularRectShape.Reset();
                particularRectShape.StartFigure();
                // The left trapezoid in the example is (30,30), (30,80), (5,105) and (5,5). It
                // closes back to the top-left corner, so its upper diagonal matches the top
                // trapezoid's.
                particularRectShape.AddLine(location.X, location.Y, location.X, location.Y + size.Height);
                particularRectShape.AddLine(location.X, location.Y + size.Height, location.X - propFadedEdgeDistance, location.Y + size.Height + propFadedEdgeDistance);
                particularRectShape.AddLine(location.X - propFadedEdgeDistance, location.Y + size.Height + propFadedEdgeDistance, location.X - propFadedEdgeDistance, location.Y - propFadedEdgeDistance);
                particularRectShape.CloseFigure();

                // This gradient runs leftward from one pixel inside the left edge to one pixel
                // beyond the trapezoid's outer edge.
                startPoint.X = location.X + 1;
                startPoint.Y = location.Y + size.Height;
                endPoint.X = location.X - propFadedEdgeDistance - 1;
                endPoint.Y = location.Y + size.Height;
                using (LinearGradientBrush particularGradientBrush = new LinearGradientBrush(startPoint, endPoint, propFadedEdgeColor, Color.Transparent))
                {
                    g.FillPath(particularGradientBrush, particularRectShape);
                }
            }
            catch (Exception)
            {
            }
        }

        //---------------------------------------------------------------------
        // Method: GetBorderExtent
        //---------------------------------------------------------------------
        /// <summary>
		/// Calculates the number of pixels required for the border effect.
		/// </summary>
        internal int GetBorderExtent()
        {
            // The border width is not counted, because both border styles draw inside the
            // rectangle. Only the active effect's distance is returned: Fade with the default 25
            // gives 25, Raised gives 5, and NoEdgeEffect or any value not listed gives 0.
            int amount = 0;

            // Determine amount of extra space needed for effects
            switch (propEdgeEffectType)
            {
                case EdgeEffectType.DropShadow:
                    amount = propShadowDistance;
                    break;
                case EdgeEffectType.GradientDropShadow:
                    amount = propGradientShadowDistance;
                    break;
                case EdgeEffectType.Raised:
                // Raised and Lowered share one case because both paint the same band geometry.
                case EdgeEffectType.Lowered:
                    amount = propRaisedLoweredEdgeAmount;
                    break;
                case EdgeEffectType.Fade:
                    amount = propFadedEdgeDistance;
                    break;
                case EdgeEffectType.NoEdgeEffect:
                    break;
            }
            return amount;
        }

        //--------------------------------------------------------------------
        // Method: ToString
        //--------------------------------------------------------------------
        /// <summary>
        /// Converts this object into an XML string describing the border.
        /// </summary>
        /// <returns>Border string.</returns>
        public override string ToString()
        {
            // Builds one line of text: for a Simple border with no effect and default values it is
            // <Border> <BorderType="Simple" EdgeEffectType="NoEdgeEffect" SimpleColor="Black"
            // SimpleWidth="1" SimpleTransparency="0" /> </Border>. Only the attributes of the
            // chosen border and effect are included.
            string val = "<Border> <";
            // Set the border and edge attributes
            val += "BorderType=\"" + BorderType + "\" ";
            // Concatenating an enum writes its name, for example "DropShadow".
            val += "EdgeEffectType=\"" + EdgeEffectType + "\" ";
            switch (BorderType)
            {
                case BorderType.Simple:
                    // Color.Name gives the known name for a named color such as "Black", and hex
                    // ARGB digits for a color built from raw values.
                    val += "SimpleColor=\"" + SimpleColor.Name + "\" ";
                    val += "SimpleWidth=\"" + SimpleWidth + "\" ";
                    val += "SimpleTransparency=\"" + SimpleTransparency + "\" ";
                    break;
                case BorderType.Texture:
                    val += "TextureImageFile=\"" + TextureImageFile + "\" ";
                    val += "TextureWidth=\"" + TextureWidth + "\" ";
                    break;
                case BorderType.NoBorder:
                    break;
                // A BorderType value that is not one of the named cases throws instead of being
                // written.
                default:
                    throw (new ArgumentException("Unknown border type property value in Border.ToString()."));
            }

            switch (EdgeEffectType)
            {
                case EdgeEffectType.DropShadow:
                    val += "DropShadowColor=\"" + DropShadowColor.Name + "\" ";
                    val += "ShadowTransparency=\"" + ShadowTransparency + "\" ";
                    val += "ShadowDistance=\"" + ShadowDistance + "\" ";
                    break;
                case EdgeEffectType.GradientDropShadow:
                    val += "GradientDropShadowColor=\"" + GradientDropShadowColor.Name + "\" ";
                    val += "GradientShadowDistance=\"" + GradientShadowDistance + "\" ";
                    break;
                case EdgeEffectType.Raised:
                case EdgeEffectType.Lowered:
                    val += "RaisedLoweredEdgeAmount=\"" + RaisedLoweredEdgeAmount + "\" ";
                    val += "RaisedLoweredColor=\"" + RaisedLoweredColor.Name + "\" ";
                    break;
                case EdgeEffectType.Fade:
                    val += "FadedEdgeDistance=\"" + FadedEdgeDistance + "\" ";
                    val += "FadedEdgeColor=\"" + FadedEdgeColor.Name + "\" ";
                    break;
                // The position of the default label does not matter, because NoEdgeEffect still
                // matches its own case below.
                default:
                    throw (new ArgumentException("Unknown EdgeEffectType type property value in Border.ToString()."));
                case EdgeEffectType.NoEdgeEffect:
                    break;
            }

            val += "/> </Border>";
            return val;
        }

        #region XML Serialization

        //-----------------------------------------------------------------------
        // Method: Serialize
        //-----------------------------------------------------------------------
        /// <summary>
        /// Serializes this object.
        /// </summary>
        protected override void SerializeToElement(XmlTextWriter writer, TemplateFlags flags)
        {
            // Any exception while writing is caught and discarded, so elements already written
            // stay in the output and the rest are missing.
            try
            {
                // Every property is written, whatever the border and effect types, as a flat run
                // of child elements in a fixed order. SerializeFromElement reads them back in
                // exactly this order.
                writer.WriteElementString("borderType",BorderType.ToString());
                writer.WriteElementString("edgeEffectType",EdgeEffectType.ToString());
                // Colors are stored as the signed integer from ToArgb, alpha included;
                // Color.Black, for example, is written as -16777216.
                writer.WriteElementString("simpleColor",SimpleColor.ToArgb().ToString());
                writer.WriteElementString("simpleWidth",SimpleWidth.ToString());
                writer.WriteElementString("simpleTransparency",SimpleTransparency.ToString());
                // The file name is stored as given, not the image, so reading it back depends on
                // the file still being available at that path.
                writer.WriteElementString("textureImageFile",TextureImageFile);
                writer.WriteElementString("textureWidth",TextureWidth.ToString());
                writer.WriteElementString("dropShadowColor",DropShadowColor.ToArgb().ToString());
                writer.WriteElementString("shadowTransparency",ShadowTransparency.ToString());
                writer.WriteElementString("shadowDistance",ShadowDistance.ToString());
                writer.WriteElementString("gradientDropShadowColor",GradientDropShadowColor.ToArgb().ToString());
                writer.WriteElementString("gradientShadowDistance",GradientShadowDistance.ToString());
                writer.WriteElementString("raisedLoweredEdgeAmount",RaisedLoweredEdgeAmount.ToString());
                writer.WriteElementString("raisedLoweredColor",RaisedLoweredColor.ToArgb().ToString());
                writer.WriteElementString("raisedLoweredTransparency",RaisedLoweredTransparency.ToString());
                writer.WriteElementString("fadedEdgeDistance",FadedEdgeDistance.ToString());
                writer.WriteElementString("fadedEdgeColor",FadedEdgeColor.ToArgb().ToString());
            }
            catch (Exception)
            {
            }
        }

        //-----------------------------------------------------------------------
        // Method: Deserialize
        //-----------------------------------------------------------------------
        /// <summary>
        /// Deserializes this object.
        /// </summary>
        protected override void SerializeFromElement(XmlTextReader reader, TemplateFlags flags)
        {
            // ReadElementString expects the named element at the current reader position. A
            // renamed, missing or reordered element throws, and the catch below ends the load
            // there. Properties read before that point keep their new values, and later ones keep
            // their old values.
            try
            {
                // Enum names are parsed without regard to case. Each assignment goes through its
                // property setter, so the usual change or redraw event is raised for each value
                // read.
                BorderType = (BorderType)Enum.Parse(typeof(BorderType),reader.ReadElementString("borderType"),true);
                EdgeEffectType = (EdgeEffectType)Enum.Parse(typeof(EdgeEffectType),reader.ReadElementString("edgeEffectType"),true);
                // FromArgb with a single integer restores all four channels, including any alpha
                // that was saved.
                SimpleColor = Color.FromArgb(Convert.ToInt32(reader.ReadElementString("simpleColor")));
                SimpleWidth = Convert.ToInt32(reader.ReadElementString("simpleWidth"));
                // Values go through the setters, so a transparency outside 0 to 100 throws here,
                // and the outer catch skips every element after it.
                SimpleTransparency = Convert.ToInt32(reader.ReadElementString("simpleTransparency"));
                // Assigning the file name through the setter reloads the bitmap from disk. A
                // missing or unreadable file leaves no texture image, and the load continues.
                string textureFile = reader.ReadElementString("textureImageFile");
                try
                {
                    TextureImageFile = textureFile;
                }
                catch (Exception)
                {
                    textureImage = null;
                }
                TextureWidth = Convert.ToInt32(reader.ReadElementString("textureWidth"));
                // As with the other colors, the stored ARGB integer is turned back into a Color;
                // the setter raises its event even when the color has not changed.
                DropShadowColor = Color.FromArgb(Convert.ToInt32(reader.ReadElementString("dropShadowColor")));
                ShadowTransparency = Convert.ToInt32(reader.ReadElementString("shadowTransparency"));
                ShadowDistance = Convert.ToInt32(reader.ReadElementString("shadowDistance"));
                GradientDropShadowColor = Color.FromArgb(Convert.ToInt32(reader.ReadElementString("gradientDropShadowColor")));
                GradientShadowDistance = Convert.ToInt32(reader.ReadElementString("gradientShadowDistance"));
                RaisedLoweredEdgeAmount = Convert.ToInt32(reader.ReadElementString("raisedLoweredEdgeAmount"));
                RaisedLoweredColor = Color.FromArgb(Convert.ToInt32(reader.ReadElementString("raisedLoweredColor")));
                // The last of the three range-checked transparencies. It is read after the
                // raised/lowered color and before the fade settings, matching the writer's order.
                RaisedLoweredTransparency = Convert.ToInt32(reader.ReadElementString("raisedLoweredTransparency"));
                FadedEdgeDistance = Convert.ToInt32(reader.ReadElementString("fadedEdgeDistance"));
                FadedEdgeColor = Color.FromArgb(Convert.ToInt32(reader.ReadElementString("fadedEdgeColor")));
            }
            catch (Exception)
            {
            }
        }

        #endregion

    }
}
