/*
 * Left (row) header cell: it is read-only and not selectable, keeps its caption as its value, and
 * builds a default draw and behavior object on first access when none was given.
 */
namespace ComCtrlsNet.GridControlInternals
{
	/// <summary>
	/// Summary description for CellLeftHeaderBase.
	/// </summary>
	public class CellLeftHeaderBase : CellHeaderBase
	{
		public CellLeftHeaderBase() : base()
		{
			this.CanSelect = false;
			this.ReadOnly = true;
		}

		public CellLeftHeaderBase(string caption) : this(caption,null,null)
		{
		}

		/// <summary>
		/// Null behavior and draw arguments leave the lazy defaults below in use.
		/// </summary>
		public CellLeftHeaderBase(string caption, ICellBehavior cellBehavior, ICellDraw cellDraw) : base()
		{
			_value = caption;
			_cellBehavior = cellBehavior;
			_cellDraw = cellDraw;
			this.CanSelect = false;
			this.ReadOnly = true;
		}

		public CellLeftHeaderBase(CellLeftHeaderBase template) : base(template)
		{
		}

		/// <summary>
		/// Clear is empty, so clearing the grid leaves the caption in place.
		/// </summary>
		public override void Clear()
		{
		}

		public override ICell Clone()
		{
			return new CellLeftHeaderBase(this);
		}

		#region Cell Appearance

		override public ICellDraw CellDraw
		{
			get
			{
				// Built on first read; setting null makes the next read build a fresh default.
				if (_cellDraw == null)
				{
					_cellDraw = new CellLeftHeaderBaseDraw(this);
				}
				return _cellDraw;
			}
			set
			{
				_cellDraw = value;
			}
		}
		#endregion

		#region Cell Behavior

		override public ICellBehavior CellBehavior
		{
			get
			{
				// The default behavior is built on first read, and setting null brings it back on
				// the next read.
				if (_cellBehavior == null)
				{
					_cellBehavior = new CellLeftHeaderBaseBehavior(this);
				}
				return _cellBehavior;
			}
			set
			{
				_cellBehavior = value;
			}
		}
		#endregion
	}
}
