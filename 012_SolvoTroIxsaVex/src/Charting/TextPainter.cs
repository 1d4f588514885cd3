/*
 * Draws text through GDI+ with a font, color, transparency, rotation, optional drop shadow and
 * alignment/trimming settings that persist between calls. Alignment and trimming live in one
 * StringFormat that the draw calls reuse and that the subclass can reach. Each DrawString call
 * saves the current transform, moves the origin, rotates, draws the shadow and then the text, and
 * puts the saved transform back. Property setters call FireChangedEvent only when the value really
 * changes and passes their checks. AutoSetAlignment picks both alignments from a label position
 * and the current angle, and the serialization pair writes and reads the settings as XML elements
 * in one fixed order.
 */
using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Drawing.Design;
using System.Windows.Forms;
using System.Xml;
using System.ComponentModel;
using System.ComponentModel.Design;
using SolvoTro.IxsaVex;


namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// Draws non-rotated or rotated text onto a graphic image. All attributes are stateful.
	/// </summary>
	[CLSCompliant(true)]
	[Browsable(true)]
	[TypeConverter(typeof(TextPainterConverter))] // Call the text provider converter, to help with serialization.
	[Description("Expand to see Text Options")] 

	public class TextPainter : PropertyObject
	{
		#region Enums

		/// <summary>
		/// Where a label sits relative to the point it is anchored to; AutoSetAlignment turns each
		/// value into a horizontal and vertical StringAlignment pair for the current rotation.
		/// </summary>
		public enum LabelPosition
		{
			Left,
			Right,
			Top,
			Bottom,
			Center,
			TopLeft,
			TopRight,
			BottomLeft,
			BottomRight
		}		

		#endregion

		#region Variables

					// Text rendering mode.
		private System.Drawing.Text.TextRenderingHint			textRenderingMode = System.Drawing.Text.TextRenderingHint.AntiAlias;

					// Text color
		private Color	textColor = Color.Black;

		/// <summary>
		/// Default font, created here and recorded as initialFont by the constructor so the
		/// finalizer can tell it apart from fonts assigned from outside.
		/// </summary>
		private Font	font	   = new System.Drawing.Font("Arial", 10);

					// The font this painter created itself, the only one it disposes.
		private Font	initialFont;

					// Holds formatting information for the text.
		internal StringFormat	format = new StringFormat();

					// Rotate the text.
		private float			rotateAngle = 0;							

					// Text transparency. 
		private int				textTransparency = 0;

		/// <summary>
		/// Transform saved by PrepareGraphics and restored by RestoreGraphics; it is shared
		/// instance state, so every draw call must pair the two before another draw starts on this
		/// painter.
		/// </summary>
		Matrix					oldTransform;

		private bool		verticalText = false;

					// Draw a shadow behind this text.
		private bool drawShadow = false;

		#endregion

	#region Constructors / Destructors

		/// <summary>
		/// Initializes a new TextPainter object
		/// </summary>
		public TextPainter()
		{
			// Remembers the font created by the field initializer; this is the only font the
			// painter ever disposes.
			initialFont = font;
		}
		/// <summary>
		/// Ensure managed objects are disposed off.
		/// </summary>
		~TextPainter()
		{
			// Disposes only while the current font is still the self-created one; a font assigned
			// through the Font property belongs to the caller and is left alone.
			if (font != null && font == initialFont)
				font.Dispose();
		}

	#endregion

	#region Properties

		/// <summary>
		/// Determines the font to use when drawing the string.
		/// </summary>
		[Browsable(true)]
		[NotifyParentProperty(true)]
		[Description("Defines the font and size of the text.")]

		public Font Font 
		{
			// Returns the stored reference, not a copy, so callers share the same Font instance.
			get { return font; }
			set 
			{ 
				// Compares references, so assigning a different Font object with identical
				// settings still counts as a change and fires the event.
				if (font != value)
				{
					font = value;
					FireChangedEvent();
				}
			}
		}

		/// <summary>
		/// Defines the horizontal alignment of the string.
		/// </summary>
		[Browsable(true)]
		[NotifyParentProperty(true)]
		[Description("Defines the horizontal alignment of the text within the textbox.")]
		public virtual StringAlignment HorizontalAlignment 
		{
			// Stored directly in the shared StringFormat, so the value is used by the next
			// DrawString call with no other step.
			get { return format.Alignment; }
			set 
			{ 
				// Virtual so a subclass can keep the same storage but change whether a change is
				// announced.
				if (format.Alignment != value)
				{
					format.Alignment = value;
					FireChangedEvent();
				}
			}
		}

		/// <summary>
		/// Defines the vertical alignment of the string.
		/// </summary>
		[Browsable(true)]
		[NotifyParentProperty(true)]
		[Description("Defines the verical alignment of the text within the textbox.")]
		public virtual StringAlignment VerticalAlignment
		{
			// Maps to StringFormat.LineAlignment: Near puts the top of the text at the anchor, Far
			// puts the bottom there.
			get { return format.LineAlignment; }
			set 
			{ 
				if (format.LineAlignment != value)
				{
					format.LineAlignment = value;
					FireChangedEvent();
				}
			}
		}
		
		/// <summary>
		/// Defines the scalar transparency amount for text component in the range (0-100%).
		/// </summary>
		[Browsable(true)]
		[DefaultValue(0)]
		[NotifyParentProperty(true)]
		[Description("Specifies the transparency of the text (0-100%) where 0 is opaque and 100 is completely transparent.")]

		public int TextTransparency 
		{
			// Percent from 0 (opaque) to 100 (invisible); DrawString turns it into an alpha byte
			// at draw time.
			get { return textTransparency; }
			set 
			{ 
				if (textTransparency != value)
				{
					// Out-of-range values are dropped silently: setting 120 or -5 keeps the old
					// value and fires no event.
					if (value >= 0 && value <= 100)
					{
						textTransparency = value;
						FireChangedEvent();
					}
				}
			}
		}

		/// <summary>
		/// Rotates the text to the specified angle in degrees.
		/// </summary>
		[Browsable(true)]
		[DefaultValue(0f)]
		[NotifyParentProperty(true)]
		[Description("Defines the angle in degrees (-359 to 359) that the text will be rotated. Note: The text will be automatically vertically and horizontally centered.")]
		

		public float RotateAngle 
		{
			// Stored as given, including negative values; PerformRotate converts it to 0..360 only
			// when drawing.
			get { return rotateAngle; }
			set 
			{ 
				if (rotateAngle != value)
				{
					// The range check rejects 360 and -360 but accepts -359 to 359, so a caller
					// wanting a full turn must use 0.
					if (value >= -359 && value <= 359)
					{
						rotateAngle = value;
						FireChangedEvent();
					}
				}
			}
		}

		/// <summary>
		/// Gets or sets the text painter color index.	
		/// </summary>
		[Browsable(true)]
		[NotifyParentProperty(true)]
		[Description("Defines the text color.")]
		public Color Color 
		{
			// The color's own alpha is not used when drawing; DrawString rebuilds the alpha from
			// TextTransparency.
			get { return textColor; }
			set 
			{ 
				if (textColor != value)
				{
					textColor = value;
					FireChangedEvent();
				}
			}
		}
		/// <summary>
		/// Follows the designer's ShouldSerialize naming pattern: black is treated as the default,
		/// so only a non-black color is written out.
		/// </summary>
		public bool ShouldSerializeColor()
		{
			if (Color.Black == textColor)
				return false;
			return true;
		}
		/// <summary>
		/// Companion to ShouldSerializeColor for the designer's reset command; it goes through the
		/// setter, so an event fires only if the color was not already black.
		/// </summary>
		public void ResetColor()
		{
			Color = Color.Black;
		}

		/// <summary>
		/// Determines the text rendering mode to use when drawing the string.
		/// </summary>
		[Browsable(true)]
		[DefaultValue(System.Drawing.Text.TextRenderingHint.AntiAlias)]
		[NotifyParentProperty(true)]
		[Description("Defines the text rendering mode.")]
		public System.Drawing.Text.TextRenderingHint TextRenderingMode 
		{
			// Applied to the Graphics object in PrepareGraphics at the start of each draw, and not
			// restored afterwards.
			get { return textRenderingMode; }
			set 
			{ 
				if (textRenderingMode != value)
				{
					textRenderingMode = value;
					FireChangedEvent();
				}
			}
		}

		/// <summary>
		/// Determines the text trimming mode to use when drawing to a rectangle that is
		/// too small to contain the text.
		/// </summary>
		[Browsable(true)]
		[DefaultValue(StringTrimming.Character)]
		[NotifyParentProperty(true)]
		[Description("Defines the text trimming mode used when the text overflows the textbox.")]
		public StringTrimming TextTrimmingMode
		{
			// Kept in the shared StringFormat like the alignments; it only has an effect when
			// drawing into a rectangle, where the text can overflow.
			get { return format.Trimming; }
			set 
			{ 
				if (format.Trimming != value)
				{
					format.Trimming = value;
					FireChangedEvent();
				}
			}
		}

		/// <summary>
		/// Determines whether to draw a shadow behind text.
		/// </summary>
		[Browsable(true)]
		[NotifyParentProperty(true)]
		[Description("Determines whether to draw a shadow behind this text.")]
		[DefaultValue(false)]
		public bool DrawShadow
		{
			// Checked by both DrawString overloads, which draw the shadow before the text so the
			// text ends up on top.
			get { return drawShadow; }
			set 
			{
				if (drawShadow != value)
				{
					drawShadow = value;
					FireChangedEvent();
				}
			}
		}


	#endregion

	#region Functions

		/// <summary>
		/// Adds a rotation around the current origin, which PrepareGraphics has already moved to
		/// the anchor point; an angle of zero leaves the transform unchanged.
		/// </summary>
		private void PerformRotate(Graphics g)
		{
			// Rotate the text by the requested amount.
			if (rotateAngle != 0)
			{
				// Make sure angle is valid (0-360)
				float angle = rotateAngle;
				// The C# remainder keeps the sign, so -90 % 360 is -90 and the next step turns it
				// into 270; -359 becomes 1.
				angle = angle % 360;
				if (angle < 0)
					angle = 360 + angle;

				// Do the rotation.
				g.RotateTransform(angle);
			}
		}

		/// <summary>
		/// Draws the specified text at the specified point using the current properties.
		/// </summary>
		/// <param name="e">PaintEventArgs that contains the graphics data used for
		/// drawing to the image</param>
		/// <param name="text">The text to output at the specified point.</param>
		/// <param name="point">The upper-left corner of the text</param>

		public void DrawString(PaintEventArgs e, string text, PointF point)
		{
		    // Public entry point that only unwraps the Graphics object from the paint event
		    // arguments.
		    DrawString(e.Graphics, text, point);
		}

		/// <summary>
		/// Point overload: the text is laid out around the anchor point after the origin is moved
		/// there, so rotation pivots on that point and the alignments decide which side of it the
		/// text falls on.
		/// </summary>
		internal void DrawString(Graphics g, string text, PointF point)
		{
			// Setup our graphics object.
			PrepareGraphics(g, point);

			// Make sure the GenericTypographic flag is NOT set, or we cannot force the rectangle
			// to wrap the words/text as-needed. This flag is automatically set when calling the
			// MeasureString function.
			format.FormatFlags = StringFormatFlags.NoClip;

			// Rotate the text if neccassary.
			PerformRotate(g);

            // Change the alpha based on the transparency.
            Color textColor2 = Color.FromArgb((100 - textTransparency) * 255 / 100, textColor.R, textColor.G, textColor.B);

            // The shadow receives the same StringFormat and is drawn in the same translated and
            // rotated space, so its offset turns with the text.
            if (drawShadow)
                DrawShadowText(g, text, font, textColor, format);

            // Draw the text.
            using (Brush textBrush = new SolidBrush(textColor2))
            { 
				// Drawn at (0,0) because PrepareGraphics already moved the origin to the requested
				// point.
				g.DrawString(text, font, textBrush, 0, 0, format);
            }

            // Restore the graphics state.
            RestoreGraphics(g);	
			
		}

		/// <summary>
		/// Draws the specified text within the specified rectangle using the current 
		/// properties.
		/// </summary>
		/// <param name="e">PaintEventArgs that contains the graphics data used for
		/// drawing to the image</param>
		/// <param name="text">The text to output within the specified rectangle.</param>
		/// <param name="rect">The drawing area for the text to output.</param>
		public void DrawString(PaintEventArgs e, string text, Rectangle rect, Color color)
		{
			// Swaps the field directly instead of using the Color property, so this one-off color
			// fires no change event and the painter's color comes back afterwards.
			Color prevColor = this.textColor;

			this.textColor = color;

			// Uses the rectangle overload, which reads textColor while it holds the temporary
			// color.
			DrawString(e, text, rect);

			// Restores the previous color so later calls without a color argument are not
			// affected.
			this.textColor = prevColor;
		}


		/// <summary>
		/// Rectangle overload: the origin is not moved, so any rotation turns around the Graphics
		/// origin and the rectangle is laid out in that rotated space. Text wraps and is trimmed
		/// inside the rectangle according to the shared format.
		/// </summary>
		public void DrawString(PaintEventArgs e, string text, Rectangle rect)
		{
			// The Graphics object comes from the caller's paint event, and the transform change
			// made here is undone by RestoreGraphics before returning.
			Graphics g = e.Graphics;

			// Setup our graphics object.
			PrepareGraphics(g, new Point(0,0));	

			// Make sure the GenericTypographic flag is NOT set, or we cannot force the rectangle
			// to wrap the words/text as-needed. This flag is automatically set when calling the
			// MeasureString function.
			format.FormatFlags = StringFormatFlags.NoClip;
			
			// Rotate the text if neccassary.
			PerformRotate(g);

            // Change the alpha based on the transparency.
            Color textColor2 = Color.FromArgb((100 - textTransparency) * 255 / 100, textColor.R, textColor.G, textColor.B);

            // The rectangle shadow copies the rectangle and shifts it by the same size-based
            // offset as the point overload.
            if (drawShadow)
                DrawShadowText(g, text, font, textColor, rect, format);


            // Draw the text.
            using (Brush textBrush = new SolidBrush(textColor2))
			{
                // Alpha is (100 - transparency) * 255 / 100 in integer math: 0 gives 255, 50 gives
                // 127 and 100 gives 0.
                g.DrawString(text, font, textBrush, rect, format);
			}

			// Restore the graphics state.
			RestoreGraphics(g);	
			
		}
		
		/// <summary>
		/// Sets up the graphics object with the properties of the text painter object.
		/// </summary>
		/// <param name="point">Location of the text within a rectangle</param>
		/// <param name="g">Graphics object to operate on.</param>
		private void PrepareGraphics(Graphics g, PointF point)
		{
			// Perform initial setup of advanced graphics properties so they are available.
			g.TextRenderingHint = textRenderingMode;			
			// Graphics.Transform returns a copy of the matrix, so the translate and rotate calls
			// that follow do not change the saved value.
			oldTransform = g.Transform;
			// Moves the origin to the anchor so that drawing at (0,0) and rotating both happen
			// relative to the anchor.
			g.TranslateTransform(point.X, point.Y);
		}		

		/// <summary>
		/// Restores the graphics object to the state it was before PrepareGraphics() was
		/// called.
		/// </summary>
		/// <param name="g">Graphics object to operate on</param>
		private void RestoreGraphics(Graphics g)
		{
			// Brings back the transform saved in PrepareGraphics, which undoes both the
			// translation and any rotation from PerformRotate.
			g.Transform = oldTransform;
		}

		/// <summary>
		/// Draws a text shadow.
		/// </summary>
		/// <param name="g">Graphics object to operate on</param>
		private void DrawShadowText(Graphics g, string propText, Font font, Color textColor, StringFormat format)
		{
			// Shadow transparency in percent; the same formula as the text gives (100 - 80) * 255
			// / 100 = 51 for the alpha.
			int alpha = 80;

			// The cast applies before the division, so a 10 pt font gives 1 + 10/12 = 1 pixel of
			// offset and a 24 pt font gives 1 + 2 = 3.
			int i = 1 + (int)font.SizeInPoints/12;
			int j = 1 + (int)font.SizeInPoints/12;

            // The passed color is overwritten, so the shadow is always black at alpha 51 whatever
            // the text color or TextTransparency.
            textColor = Color.Black;

            // Change the alpha based on the transparency.
            Color shadowColor = Color.FromArgb((100 - alpha) * 255 / 100, textColor.R, textColor.G, textColor.B);
            
            // Draw the text.
            using (Brush textBrush = new SolidBrush(shadowColor))
				{
					// Create rectangle to draw to.
					PointF point = new PointF((float)i, (float)j);

					// With wrapping...
					g.DrawString(propText, font, textBrush, point, format);					
				}

		}

		/// <summary>
		/// Rectangle form of the shadow: same color and offset rules, applied by moving a copy of
		/// the rectangle.
		/// </summary>
		private void DrawShadowText(Graphics g, string propText, Font font, Color textColor, RectangleF rect,
			StringFormat format)
		{
			// The same 80 percent transparency as the point shadow, giving alpha 51.
			int alpha = 80;

			// Equal offsets on both axes, so the shadow always falls diagonally down and to the
			// right in the current coordinate space.
			int i = 1 + (int)font.SizeInPoints/12;
			int j = 1 + (int)font.SizeInPoints/12;

			// Black replaces the caller's color here as well.
			textColor = Color.Black;

			// Change the alpha based on the transparency.
			Color shadowColor = Color.FromArgb((100 - alpha) * 255 / 100, textColor.R, textColor.G, textColor.B);

			// Draw the text.
			using (Brush textBrush = new SolidBrush(shadowColor))
			{
				// Create rectangle to draw to.
				rect = new RectangleF(
					rect.Location.X + i,
					rect.Location.Y + j,
					rect.Size.Width,
					rect.Size.Height);

				// With wrapping...
				g.DrawString(propText, font, textBrush, rect, format);					
			}

		}
		#endregion

		#region Overrides

		/// <summary>
		/// Returns an empty string.
		/// </summary>
		/// <returns>An empty string.</returns>
		public override string ToString()
		{
			// Make the list box draw a blank string.
			return "";
		}


        /// <summary>
        /// Sets both alignments so that text drawn at an anchor point ends up on the requested side
        /// of it, taking the current RotateAngle into account. Exact multiples of 90 are tested
        /// first, then the open ranges between them. Negative angles other than zero match no
        /// branch and leave the alignments unchanged.
        /// </summary>
        public void AutoSetAlignment(LabelPosition pos)
        {
            // Assignments go through the virtual alignment properties, so each one that changes
            // fires an event here but not in TextPainterAxis.
            switch (pos)
            {
                // Example at angle 0: Center horizontally and Near vertically puts the top middle
                // of the text on the anchor, so the text hangs below it.
                case (TextPainter.LabelPosition.Bottom):

                    if (RotateAngle == 0)
                    {
                        this.HorizontalAlignment = StringAlignment.Center;
                        this.VerticalAlignment = StringAlignment.Near;
                    }
                    else
                        if (RotateAngle == 90)
                    {
                        this.HorizontalAlignment = StringAlignment.Near;
                        this.VerticalAlignment = StringAlignment.Center;
                    }
                    else
                        if (RotateAngle == 180)
                    {
                        this.HorizontalAlignment = StringAlignment.Center;
                        this.VerticalAlignment = StringAlignment.Far;
                    }
                    else
                        if (RotateAngle == 270)
                    {
                        this.HorizontalAlignment = StringAlignment.Far;
                        this.VerticalAlignment = StringAlignment.Center;
                    }
                    else
                        if (RotateAngle > 0 && RotateAngle < 90)
                    {
                        // For angles strictly between the quarter turns, one of the text's corners
                        // is pinned to the anchor instead of an edge midpoint.
                        HorizontalAlignment = StringAlignment.Near;
                        VerticalAlignment = StringAlignment.Near;
                    }
                    else
                        if (RotateAngle > 90 && RotateAngle < 180)
                    {
                        HorizontalAlignment = StringAlignment.Near;
                        VerticalAlignment = StringAlignment.Far;

                    }
                    else
                        if (RotateAngle > 180 && RotateAngle < 270)
                    {
                        HorizontalAlignment = StringAlignment.Far;
                        VerticalAlignment = StringAlignment.Far;
                    }
                    else
                        if (RotateAngle > 270 && RotateAngle < 360)
                    {
                        HorizontalAlignment = StringAlignment.Far;
                        VerticalAlignment = StringAlignment.Near;
                    }

                    // Each case ends here whether or not a branch matched, so angles that match no
                    // branch keep their earlier alignments.
                    break;

                // Mirror of Bottom: at angle 0, Center and Far put the bottom middle of the text
                // on the anchor, so it sits above.
                case (TextPainter.LabelPosition.Top):

                    if (RotateAngle == 0)
                    {
                        this.HorizontalAlignment = StringAlignment.Center;
                        this.VerticalAlignment = StringAlignment.Far;
                    }
                    else
                        if (RotateAngle == 90)
                    {
                        this.HorizontalAlignment = StringAlignment.Far;
                        this.VerticalAlignment = StringAlignment.Center;
                    }
                    else
                        if (RotateAngle == 180)
                    {
                        this.HorizontalAlignment = StringAlignment.Center;
                        this.VerticalAlignment = StringAlignment.Near;
                    }
                    else
                        if (RotateAngle == 270)
                    {
                        this.HorizontalAlignment = StringAlignment.Near;
                        this.VerticalAlignment = StringAlignment.Center;
                    }
                    // Texts rotation may be upside-down, so reverse alignment.
                    else
                        if (RotateAngle > 0 && RotateAngle < 90)
                    {
                        HorizontalAlignment = StringAlignment.Far;
                        VerticalAlignment = StringAlignment.Far;
                    }
                    else
                        if (RotateAngle > 90 && RotateAngle < 180)
                    {
                        HorizontalAlignment = StringAlignment.Far;
                        VerticalAlignment = StringAlignment.Near;

                    }
                    else
                        if (RotateAngle > 180 && RotateAngle < 270)
                    {
                        HorizontalAlignment = StringAlignment.Near;
                        VerticalAlignment = StringAlignment.Near;
                    }
                    else
                        if (RotateAngle > 270 && RotateAngle < 360)
                    {
                        HorizontalAlignment = StringAlignment.Near;
                        VerticalAlignment = StringAlignment.Far;
                    }

                    break;

                // At angle 0, Far and Center end the text at the anchor and center it vertically,
                // so it sits to the left of the point.
                case (TextPainter.LabelPosition.Left):

                    if (RotateAngle == 0)
                    {
                        this.HorizontalAlignment = StringAlignment.Far;
                        this.VerticalAlignment = StringAlignment.Center;
                    }
                    else
                        if (RotateAngle == 90)
                    {
                        this.HorizontalAlignment = StringAlignment.Center;
                        this.VerticalAlignment = StringAlignment.Near;
                    }
                    else
                        if (RotateAngle == 180)
                    {
                        this.HorizontalAlignment = StringAlignment.Near;
                        this.VerticalAlignment = StringAlignment.Center;
                    }
                    else
                        if (RotateAngle == 270)
                    {
                        this.HorizontalAlignment = StringAlignment.Center;
                        this.VerticalAlignment = StringAlignment.Far;
                    }
                    // Texts rotation may be upside-down, so reverse alignment.
                    else
                        if (RotateAngle > 0 && RotateAngle < 90)
                    {
                        HorizontalAlignment = StringAlignment.Far;
                        VerticalAlignment = StringAlignment.Near;
                    }
                    else
                        if (RotateAngle > 90 && RotateAngle < 180)
                    {
                        HorizontalAlignment = StringAlignment.Near;
                        VerticalAlignment = StringAlignment.Near;

                    }
                    else
                        if (RotateAngle > 180 && RotateAngle < 270)
                    {
                        HorizontalAlignment = StringAlignment.Near;
                        VerticalAlignment = StringAlignment.Far;
                    }
                    else
                        if (RotateAngle > 270 && RotateAngle < 360)
                    {
                        HorizontalAlignment = StringAlignment.Far;
                        VerticalAlignment = StringAlignment.Far;
                    }

                    break;
                // At angle 0 both alignments are Far, so the text's bottom-right corner touches
                // the anchor and the text lies up and to the left.
                case (TextPainter.LabelPosition.TopLeft):

                    if (RotateAngle == 0)
                    {
                        this.HorizontalAlignment = StringAlignment.Far;
                        this.VerticalAlignment = StringAlignment.Far;
                    }
                    else
                        if (RotateAngle == 90)
                    {
                        this.HorizontalAlignment = StringAlignment.Far;
                        this.VerticalAlignment = StringAlignment.Near;
                    }
                    else
                        if (RotateAngle == 180)
                    {
                        this.HorizontalAlignment = StringAlignment.Near;
                        this.VerticalAlignment = StringAlignment.Near;
                    }
                    else
                        if (RotateAngle == 270)
                    {
                        this.HorizontalAlignment = StringAlignment.Near;
                        this.VerticalAlignment = StringAlignment.Far;
                    }
                    // Texts rotation may be upside-down, so reverse alignment.
                    else
                        if (RotateAngle > 0 && RotateAngle < 90)
                    {
                        HorizontalAlignment = StringAlignment.Far;
                        VerticalAlignment = StringAlignment.Center;
                    }
                    else
                        if (RotateAngle > 90 && RotateAngle < 180)
                    {
                        HorizontalAlignment = StringAlignment.Far;
                        VerticalAlignment = StringAlignment.Near;

                    }
                    else
                        if (RotateAngle > 180 && RotateAngle < 270)
                    {
                        HorizontalAlignment = StringAlignment.Near;
                        VerticalAlignment = StringAlignment.Center;
                    }
                    else
                        if (RotateAngle > 270 && RotateAngle < 360)
                    {
                        HorizontalAlignment = StringAlignment.Near;
                        VerticalAlignment = StringAlignment.Far;
                    }


                    break;
                // At angle 0, Far and Near put the top-right corner on the anchor, so the text
                // lies below and to the left.
                case (TextPainter.LabelPosition.BottomLeft):

                    if (RotateAngle == 0)
                    {
                        this.HorizontalAlignment = StringAlignment.Far;
                        this.VerticalAlignment = StringAlignment.Near;
                    }
                    else
                        if (RotateAngle == 90)
                    {
                        this.HorizontalAlignment = StringAlignment.Near;
                        this.VerticalAlignment = StringAlignment.Near;
                    }
                    else
                        if (RotateAngle == 180)
                    {
                        this.HorizontalAlignment = StringAlignment.Near;
                        this.VerticalAlignment = StringAlignment.Far;
                    }
                    else
                        if (RotateAngle == 270)
                    {
                        this.HorizontalAlignment = StringAlignment.Far;
                        this.VerticalAlignment = StringAlignment.Far;
                    }
                    // Texts rotation may be upside-down, so reverse alignment.
                    else
                        if (RotateAngle > 0 && RotateAngle < 90)
                    {
                        HorizontalAlignment = StringAlignment.Near;
                        VerticalAlignment = StringAlignment.Near;
                    }
                    else
                        if (RotateAngle > 90 && RotateAngle < 180)
                    {
                        HorizontalAlignment = StringAlignment.Near;
                        VerticalAlignment = StringAlignment.Center;

                    }
                    else
                        if (RotateAngle > 180 && RotateAngle < 270)
                    {
                        HorizontalAlignment = StringAlignment.Far;
                        VerticalAlignment = StringAlignment.Far;
                    }
                    else
                        if (RotateAngle > 270 && RotateAngle < 360)
                    {
                        HorizontalAlignment = StringAlignment.Far;
                        VerticalAlignment = StringAlignment.Near;
                    }

                    break;
                // At angle 0, Near and Center start the text at the anchor, centered vertically,
                // so it extends to the right.
                case (TextPainter.LabelPosition.Right):

                    if (RotateAngle == 0)
                    {
                        this.HorizontalAlignment = StringAlignment.Near;
                        this.VerticalAlignment = StringAlignment.Center;
                    }
                    else
                        if (RotateAngle == 90)
                    {
                        this.HorizontalAlignment = StringAlignment.Center;
                        this.VerticalAlignment = StringAlignment.Far;
                    }
                    else
                        if (RotateAngle == 180)
                    {
                        this.HorizontalAlignment = StringAlignment.Far;
                        this.VerticalAlignment = StringAlignment.Center;
                    }
                    else
                        if (RotateAngle == 270)
                    {
                        this.HorizontalAlignment = StringAlignment.Center;
                        this.VerticalAlignment = StringAlignment.Near;
                    }
                    // Texts rotation may be upside-down, so reverse alignment.
                    else
                        if (RotateAngle > 0 && RotateAngle < 90)
                    {
                        HorizontalAlignment = StringAlignment.Near;
                        VerticalAlignment = StringAlignment.Far;
                    }
                    else
                        if (RotateAngle > 90 && RotateAngle < 180)
                    {
                        HorizontalAlignment = StringAlignment.Far;
                        VerticalAlignment = StringAlignment.Far;

                    }
                    else
                        if (RotateAngle > 180 && RotateAngle < 270)
                    {
                        HorizontalAlignment = StringAlignment.Far;
                        VerticalAlignment = StringAlignment.Near;
                    }
                    else
                        if (RotateAngle > 270 && RotateAngle < 360)
                    {
                        HorizontalAlignment = StringAlignment.Near;
                        VerticalAlignment = StringAlignment.Near;
                    }

                    break;
                // At angle 0, Near and Far put the bottom-left corner on the anchor, placing the
                // text up and to the right.
                case (TextPainter.LabelPosition.TopRight):

                    if (RotateAngle == 0)
                    {
                        this.HorizontalAlignment = StringAlignment.Near;
                        this.VerticalAlignment = StringAlignment.Far;
                    }
                    else
                        if (RotateAngle == 90)
                    {
                        this.HorizontalAlignment = StringAlignment.Far;
                        this.VerticalAlignment = StringAlignment.Far;
                    }
                    else
                        if (RotateAngle == 180)
                    {
                        this.HorizontalAlignment = StringAlignment.Far;
                        this.VerticalAlignment = StringAlignment.Near;
                    }
                    else
                        if (RotateAngle == 270)
                    {
                        this.HorizontalAlignment = StringAlignment.Near;
                        this.VerticalAlignment = StringAlignment.Near;
                    }
                    // Texts rotation may be upside-down, so reverse alignment.
                    else
                        if (RotateAngle > 0 && RotateAngle < 90)
                    {
                        HorizontalAlignment = StringAlignment.Far;
                        VerticalAlignment = StringAlignment.Far;
                    }
                    else
                        if (RotateAngle > 90 && RotateAngle < 180)
                    {
                        HorizontalAlignment = StringAlignment.Far;
                        VerticalAlignment = StringAlignment.Far;

                    }
                    else
                        if (RotateAngle > 180 && RotateAngle < 270)
                    {
                        HorizontalAlignment = StringAlignment.Near;
                        VerticalAlignment = StringAlignment.Near;
                    }
                    else
                        if (RotateAngle > 270 && RotateAngle < 360)
                    {
                        HorizontalAlignment = StringAlignment.Near;
                        VerticalAlignment = StringAlignment.Center;
                    }

                    break;
                // At angle 0 both alignments are Near, so the top-left corner sits on the anchor
                // and the text extends down and to the right.
                case (TextPainter.LabelPosition.BottomRight):

                    if (RotateAngle == 0)
                    {
                        this.HorizontalAlignment = StringAlignment.Near;
                        this.VerticalAlignment = StringAlignment.Near;
                    }
                    else
                        if (RotateAngle == 90)
                    {
                        this.HorizontalAlignment = StringAlignment.Near;
                        this.VerticalAlignment = StringAlignment.Far;
                    }
                    else
                        if (RotateAngle == 180)
                    {
                        this.HorizontalAlignment = StringAlignment.Far;
                        this.VerticalAlignment = StringAlignment.Far;
                    }
                    else
                        if (RotateAngle == 270)
                    {
                        this.HorizontalAlignment = StringAlignment.Far;
                        this.VerticalAlignment = StringAlignment.Near;
                    }
                    // Texts rotation may be upside-down, so reverse alignment.
                    else
                        if (RotateAngle > 0 && RotateAngle < 90)
                    {
                        HorizontalAlignment = StringAlignment.Near;
                        VerticalAlignment = StringAlignment.Center;
                    }
                    else
                        if (RotateAngle > 90 && RotateAngle < 180)
                    {
                        HorizontalAlignment = StringAlignment.Near;
                        VerticalAlignment = StringAlignment.Far;

                    }
                    else
                        if (RotateAngle > 180 && RotateAngle < 270)
                    {
                        HorizontalAlignment = StringAlignment.Far;
                        VerticalAlignment = StringAlignment.Center;
                    }
                    else
                        if (RotateAngle > 270 && RotateAngle < 360)
                    {
                        HorizontalAlignment = StringAlignment.Far;
                        VerticalAlignment = StringAlignment.Near;
                    }

                    break;
                // Centering on both axes gives the same placement at any angle, so RotateAngle is
                // not checked.
                case (TextPainter.LabelPosition.Center):

                    this.HorizontalAlignment = StringAlignment.Center;
                    this.VerticalAlignment = StringAlignment.Center;

                    break;

            }
        }
		#endregion

		#region Serialization

		/// <summary>
		/// Serilaizes this object to the XML template file.
		/// </summary>
		protected override void SerializeToElement(XmlTextWriter writer, TemplateFlags flags)
		{
			// Any exception is swallowed, so a failed write leaves the elements already written in
			// place and no error reaches the caller.
			try
			{
				// The font goes first; SerializeFromElement reads it first too, and the order of
				// all later elements must match as well.
				SerializeFontToTemplate(writer, flags, Font);
				writer.WriteElementString("horizontalAlignment", format.Alignment.ToString());
				writer.WriteElementString("verticalAlignment", format.LineAlignment.ToString());
				writer.WriteElementString("textTransparency", TextTransparency.ToString());
				// Written with the invariant culture so the decimal separator does not depend on
				// the machine's locale.
				writer.WriteElementString("rotateAngle", RotateAngle.ToString(System.Globalization.CultureInfo.InvariantCulture));
                // Stored as the signed 32-bit ARGB integer, so the color's alpha travels with it
                // and Color.FromArgb restores it exactly.
                writer.WriteElementString("color", Color.ToArgb().ToString());
				writer.WriteElementString("textRenderingMode", TextRenderingMode.ToString());
				writer.WriteElementString("textTrimmingMode", format.Trimming.ToString());
				// bool.ToString gives "True" or "False", which Convert.ToBoolean accepts when the
				// value is read back.
				writer.WriteElementString("drawShadow", DrawShadow.ToString());
			}
			catch (Exception)
			{
			}
		}
        
		/// <summary>
		/// Serilaizes this object from the XML template file.
		/// </summary>
		protected override void SerializeFromElement(XmlTextReader reader, TemplateFlags flags)
		{
			// ReadElementString expects the elements in the exact order they were written; a
			// missing or reordered element throws, and the swallowed exception leaves every later
			// setting at its previous value.
			try
			{
				// Goes through the Font setter, so the loaded font is not the self-created one and
				// will not be disposed by the finalizer.
				Font = SerializeFontFromTemplate(reader, flags);
				// The alignments and trimming are written straight into the StringFormat, skipping
				// the property setters and their change events; parsing ignores case.
				format.Alignment = (StringAlignment)Enum.Parse(typeof(StringAlignment), reader.ReadElementString("horizontalAlignment"), true);
				format.LineAlignment = (StringAlignment)Enum.Parse(typeof(StringAlignment), reader.ReadElementString("verticalAlignment"), true);
				// Uses the property setter, so a stored value outside 0..100 is silently ignored
				// and the current transparency stays.
				TextTransparency = Convert.ToInt32(reader.ReadElementString("textTransparency"));
				// The setter's range check applies here too, so a stored angle outside -359..359
				// is dropped.
				RotateAngle = (float)ReadNumber(reader.ReadElementString("rotateAngle"));
				// Rebuilds the color from the ARGB integer written by SerializeToElement, alpha
				// included.
				Color = Color.FromArgb(Convert.ToInt32(reader.ReadElementString("color")));
				TextRenderingMode = (System.Drawing.Text.TextRenderingHint)Enum.Parse(typeof(System.Drawing.Text.TextRenderingHint), reader.ReadElementString("textRenderingMode"), true);
				format.Trimming = (StringTrimming)Enum.Parse(typeof(StringTrimming), reader.ReadElementString("textTrimmingMode"), true);
				// Read last, matching its position as the final element written by
				// SerializeToElement.
				DrawShadow = Convert.ToBoolean(reader.ReadElementString("drawShadow"));
			}
			catch (Exception)
			{
			}
		}
        
		#endregion
	}
}
