using System;
using System.Drawing;
using System.Windows.Forms;

namespace ComCtrlsNet.GridControlInternals
{
	/// <summary>
	/// A plain grid cell holding a value; it is drawn by CellBaseDraw and handled by
	/// CellBaseBehavior unless others are set. Its Cells and Position are set by the
	/// CellsCollection that holds it.
	/// </summary>
	public class CellBase : ICell, IComparable
	{
		protected object _value;
		protected ICellDraw _cellDraw;
		protected ICellBehavior _cellBehavior;
		protected bool _readOnly;
		protected bool _canSelect = true;
		protected bool _isEdited;
		protected bool _isCurrent;
		protected string _errorDescription;
		protected CellsCollection _cells;
		protected Cursor _cursor;
		protected string _toolTip;
		protected object _tag;
		protected ContentAlignment _textAlignment = ContentAlignment.MiddleLeft;
		protected int _imageIndex = -1;
		protected ImageList _imageList;
		protected ContentAlignment _imageAlignment = ContentAlignment.MiddleLeft;
		protected Position _position = Position.Empty;

		#region Constructors

		/// <summary>
		/// Initializes a new empty cell.
		/// </summary>
		public CellBase()
		{
		}

		/// <summary>
		/// Initializes a new cell with the given value.
		/// </summary>
		public CellBase(object value)
		{
			_value = value;
		}

		/// <summary>
		/// Initializes a new cell as a copy of the template; drawer and behaviour are cloned for the
		/// new cell, and the copy belongs to no collection yet.
		/// </summary>
		public CellBase(CellBase template)
		{
			_value = template._value;
			_readOnly = template._readOnly;
			_canSelect = template._canSelect;
			_errorDescription = template._errorDescription;
			_cursor = template._cursor;
			_toolTip = template._toolTip;
			_tag = template._tag;
			_textAlignment = template._textAlignment;
			_imageIndex = template._imageIndex;
			_imageList = template._imageList;
			_imageAlignment = template._imageAlignment;
			if (template._cellDraw != null)
				_cellDraw = template._cellDraw.Clone(this);
			if (template._cellBehavior != null)
				_cellBehavior = template._cellBehavior.Clone(this);
		}

		#endregion

		public virtual ICell Clone()
		{
			return new CellBase(this);
		}

		public override string ToString()
		{
			return $"{GetType().Name}: '{_value}'";
		}

		/// <summary>
		/// Orders cells by their text in natural order ("item2" before "item10"), case-insensitive.
		/// </summary>
		public virtual int CompareTo(object obj)
		{
			ICell other = obj as ICell;
			if (other == null)
				return 1;
			return StringComparerEx.CompareText(Text, other.Text, true, false);
		}

		#region Value

		/// <summary>
		/// Gets or sets the value; a change is reported to the grid and repaints the cell.
		/// </summary>
		public virtual object Value
		{
			get { return _value; }
			set
			{
				if (!object.Equals(_value, value))
				{
					_value = value;
					if (_cells != null && _cells.GridControl != null)
						_cells.GridControl.OnValueModified(this);
					Invalidate();
				}
			}
		}

		public virtual string Text
		{
			get { return _value == null ? string.Empty : _value.ToString(); }
			set { Value = value; }
		}

		/// <summary>
		/// Empties a cell that is not read-only.
		/// </summary>
		public virtual void Clear()
		{
			if (!_readOnly)
				Value = null;
		}

		#endregion

		#region State

		public virtual bool ReadOnly
		{
			get { return _readOnly; }
			set { _readOnly = value; }
		}

		public virtual bool CanSelect
		{
			get { return _canSelect; }
			set { _canSelect = value; }
		}

		public virtual bool IsEdited
		{
			get { return _isEdited; }
			set { _isEdited = value; }
		}

		public virtual bool IsCurrent
		{
			get { return _isCurrent; }
			set { _isCurrent = value; }
		}

		public virtual string ErrorDescription
		{
			get { return _errorDescription; }
			set { _errorDescription = value; }
		}

		public virtual CellsCollection Cells
		{
			get { return _cells; }
			set { _cells = value; }
		}

		public virtual Position Position
		{
			get { return _position; }
			set { _position = value; }
		}

		public virtual object Tag
		{
			get { return _tag; }
			set { _tag = value; }
		}

		#endregion

		#region Appearance and behaviour

		public virtual ICellDraw CellDraw
		{
			get
			{
				if (_cellDraw == null)
					_cellDraw = new CellBaseDraw(this);
				return _cellDraw;
			}
			set { _cellDraw = value; }
		}

		public virtual ICellBehavior CellBehavior
		{
			get
			{
				if (_cellBehavior == null)
					_cellBehavior = new CellBaseBehavior(this);
				return _cellBehavior;
			}
			set { _cellBehavior = value; }
		}

		public virtual Cursor Cursor
		{
			get { return _cursor; }
			set { _cursor = value; }
		}

		public virtual string ToolTip
		{
			get { return _toolTip; }
			set { _toolTip = value; }
		}

		public virtual ContentAlignment TextAlignment
		{
			get { return _textAlignment; }
			set { _textAlignment = value; }
		}

		public virtual int ImageIndex
		{
			get { return _imageIndex; }
			set { _imageIndex = value; }
		}

		public virtual ImageList ImageList
		{
			get { return _imageList; }
			set { _imageList = value; }
		}

		public virtual ContentAlignment ImageAlignment
		{
			get { return _imageAlignment; }
			set { _imageAlignment = value; }
		}

		#endregion

		/// <summary>
		/// Repaints the cell's part of the grid.
		/// </summary>
		public virtual void Invalidate()
		{
			if (_cells != null && _cells.GridControl != null && !_cells.GridControl.IsUpdated)
				_cells.GridControl.Invalidate(true);
		}
	}
}
