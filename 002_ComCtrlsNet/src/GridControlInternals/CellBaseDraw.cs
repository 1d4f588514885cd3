using System;
using System.Drawing;
using System.Drawing.Drawing2D;

namespace ComCtrlsNet.GridControlInternals
{
	/// <summary>
	/// Default cell painter: background, then image and text, then border, using shared stock
	/// brushes and pens by default.
	/// </summary>
	public class CellBaseDraw : ICellDraw		
	{
		#region protected members

		protected ICell _cell;
		protected Font _font;
		protected Brush _brush;
		protected Brush _brushReadOnly;
		protected Brush _backBrush;
		protected Pen _borderPen;
		
		#endregion
		
		#region construction

		/// <summary>
		/// Constructs an instance with default values.
		/// </summary>
		public CellBaseDraw(ICell cell)
		{
			_cell = cell;
			_font = new Font(FontFamily.GenericSansSerif, 8F);
			_brush = Brushes.Black;
			_brushReadOnly = Brushes.DarkGray;
			_backBrush = Brushes.White;
			_borderPen = Pens.LightGray;
		}
		/// <summary>
		/// Constructs an instance with the values given by the template.
		/// </summary>
		public CellBaseDraw(CellBaseDraw template, ICell cell)
		{
			_cell = cell;
			// Font, brushes and pen are shared with the template by reference, not copied.
			_font = template._font;
			_brush = template._brush;
			_brushReadOnly = template._brushReadOnly;
			_backBrush = template._backBrush;
			_borderPen = template._borderPen;		
		}

		public virtual ICellDraw Clone(ICell newCell)
		{
			return new CellBaseDraw(this,newCell);
		}
		
		#endregion		
		
		#region public methods
		public virtual void Draw(object sender, DrawArgs da)
		{
			// Order matters: the background is filled first so the face and border are drawn on
			// top of it.
			DrawBackground(sender,da);
			DrawFace(sender,da);
			DrawBorder(sender,da);
		}
		/// <summary>
		/// Draws the cell image and the cell text according to their alignments.
		/// </summary>
		public virtual void DrawFace(object sender, DrawArgs da)
		{			
			if (_cell != null)
			{
				Size imageSize = Size.Empty;
				
				// Text starts out filling the whole cell and is narrowed below when an image is
				// placed to the left or right.
				Rectangle textRect = Rectangle.Ceiling(da.cellClipRect);

				SizeF textSize = da.Graphics.MeasureString(_cell.Text,_font);
				StringFormat sf = new StringFormat(StringFormatFlags.MeasureTrailingSpaces|
					StringFormatFlags.NoWrap|StringFormatFlags.NoClip);
				sf.Trimming = StringTrimming.EllipsisPath;


				// check cell image                
				if (_cell.ImageList !=null)
				{
					imageSize = _cell.ImageList.ImageSize;
					Rectangle imgRect = new Rectangle(Point.Ceiling(da.cellClipRect.Location), imageSize);
					ContentAlignment imgAlign = _cell.ImageAlignment;
					switch (imgAlign)
					{
						case ContentAlignment.TopLeft:
						case ContentAlignment.MiddleLeft:
						case ContentAlignment.BottomLeft:
							imgRect.X = (int)da.cellClipRect.X + 2;
							// Text begins 2 px right of the image; Width is reduced by the
							// offset inside the cell.
							int rightImage = imgRect.Right + 2;
							textRect.Width -= rightImage - textRect.X;
							textRect.X = rightImage;
							break;
						case ContentAlignment.TopRight:
						case ContentAlignment.MiddleRight:
						case ContentAlignment.BottomRight:
							// This X is measured from the cell's left edge plus the cell width.
							imgRect.X = (int)(da.cellClipRect.X + da.cellClipRect.Width - imageSize.Width - 3);
							textRect.Width = imgRect.Left - (int)da.cellClipRect.X;
							break;
						case ContentAlignment.TopCenter:
						case ContentAlignment.MiddleCenter:
						case ContentAlignment.BottomCenter:
							imgRect.X = (int)(da.cellClipRect.X + da.cellClipRect.Width/2 - imageSize.Width/2);
							break;
					}

					switch (_cell.ImageAlignment)
					{
						case ContentAlignment.TopLeft:
						case ContentAlignment.TopCenter:
						case ContentAlignment.TopRight:
							imgRect.Y = (int)(da.cellClipRect.Y + 2);
							break;
						case ContentAlignment.MiddleLeft:
						case ContentAlignment.MiddleCenter:
						case ContentAlignment.MiddleRight:
							imgRect.Y = (int)(da.cellClipRect.Y + da.cellClipRect.Height / 2 - imageSize.Height / 2);
							break;
						case ContentAlignment.BottomLeft:	
						case ContentAlignment.BottomCenter:	
						case ContentAlignment.BottomRight:
							imgRect.Y = (int)da.cellClipRect.Bottom - (int)imageSize.Height - 2;
							break;
					}
					// A negative ImageIndex means the cell has no image, and nothing is drawn.
					if (imgRect.Width > 0 && _cell.ImageIndex > -1)
						da.Graphics.DrawImage(_cell.ImageList.Images[_cell.ImageIndex],imgRect);
				}
			
				// Top alignments keep textRect.Y at the cell top, from the Ceiling above.
				switch (_cell.TextAlignment)
				{
					case ContentAlignment.MiddleLeft:
					case ContentAlignment.MiddleCenter:
					case ContentAlignment.MiddleRight:
						textRect.Y = (int)(da.cellClipRect.Y + da.cellClipRect.Height/2 - textSize.Height/2);
						break;
					case ContentAlignment.BottomLeft:
					case ContentAlignment.BottomCenter:
					case ContentAlignment.BottomRight:
						textRect.Y = (int)(da.cellClipRect.Bottom - textSize.Height - 2);
						break;
				}
				switch (_cell.TextAlignment)
				{
					case ContentAlignment.TopRight:
					case ContentAlignment.MiddleRight:
					case ContentAlignment.BottomRight:
						// LineAlignment stays Near, since textRect.Y already places the text
						// vertically.
						sf.Alignment = StringAlignment.Far;
						sf.LineAlignment = StringAlignment.Near;
						break;
					case ContentAlignment.TopCenter:
					case ContentAlignment.MiddleCenter:
					case ContentAlignment.BottomCenter:
						sf.Alignment = StringAlignment.Center;
						sf.LineAlignment = StringAlignment.Near;
						break;
				}

				// Text is skipped when the image leaves no width, e.g. a 16 px image in an 18 px
				// cell.
				if (textRect.Width > 0)
				{
					if (_cell.ReadOnly)
						da.Graphics.DrawString(_cell.Text, _font, _brushReadOnly, textRect, sf);
					else
						da.Graphics.DrawString(_cell.Text, _font, _brush, textRect, sf);
				}				
			}
		}
		public virtual void DrawBackground(object sender, DrawArgs da)
		{
			da.Graphics.FillRectangle(_backBrush,da.cellClipRect);
		}
		public virtual void DrawBorder(object sender, DrawArgs da)
		{
			da.Graphics.DrawRectangle(_borderPen, Rectangle.Ceiling(da.cellClipRect));
		}
		#endregion

		#region size estimation

		public Size EstimateSize()
		{
			if (_cell.Cells != null)			
				return EstimateSize(_cell.Cells.GridControl.CreateGraphics());
			else
				return new Size(0,0);
		}

		public virtual Size EstimateSize(Graphics g)
		{
			if (g!= null)
			{
				// Padding: text width + 10 and height + 2; for example a 40x13 text gives 50x15.
				Size estSize = g.MeasureString(_cell.Text,_font).ToSize();
				estSize.Width += 10;
				estSize.Height += 2;
				// Centred images overlap the text, so only left or right images add width (image +
				// 5) and can raise the height to image + 4.
				if (_cell != null && 
					_cell.ImageList != null && 
					_cell.ImageIndex > -1 && 
					_cell.ImageAlignment != ContentAlignment.TopCenter &&
					_cell.ImageAlignment != ContentAlignment.MiddleCenter &&
					_cell.ImageAlignment != ContentAlignment.BottomCenter)
				{
					estSize.Width += _cell.ImageList.ImageSize.Width + 5;
					estSize.Height = Math.Max(_cell.ImageList.ImageSize.Height + 4,estSize.Height);
				}
				return estSize;
			}				
			else
				return System.Drawing.Size.Empty;
		}
		#endregion

		#region properties

		/// <summary>
		/// Gets or sets the background brush for the cell (only in not SelectionOnly mode).
		/// </summary>
		public Brush BackgroundBrush
		{
			get {return _backBrush;}
			set {_backBrush = value;}
		}
		/// <summary>
		/// Gets or sets the brush that is used to draw the cell text, when the cell is NOT read only.
		/// </summary>
		public Brush TextBrush
		{
			get {return _brush;}
			set {_brush = value;}
		}
		/// <summary>
		/// Gets or sets the brush that is used to draw the cell text, when the cell is read only.
		/// </summary>
		public Brush TextReadOnlyBrush
		{
			get{return _brushReadOnly;}
			set{_brushReadOnly = value;}
		}
		/// <summary>
		/// Gets or sets the font, which is used to draw the cell text.
		/// </summary>
		public Font TextFont
		{
			get{return _font;}
			set{_font = value;}
		}
		/// <summary>
		/// Gets or sets the pen to use for border painting.
		/// </summary>
		public Pen BorderPen
		{
			get{return _borderPen; }
			set{	_borderPen = value;}
		}
		#endregion

	}
}
