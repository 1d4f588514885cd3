/*
 * Top (column) header cell: it is read-only and not selectable, keeps its caption as its value,
 * and builds its own draw and behavior objects on first access when none was supplied.
 */
namespace ComCtrlsNet.GridControlInternals
{
	/// <summary>
	/// Summary description for CellTopHeaderBase.
	/// </summary>
	public class CellTopHeaderBase : CellHeaderBase
	{
		public CellTopHeaderBase()
		{
			this.CanSelect = false;
			this.ReadOnly = true;
		}

		public CellTopHeaderBase(string caption) : this(caption,null,null)
		{
		}

		/// <summary>
		/// Null behavior or draw arguments leave the lazy defaults below in use.
		/// </summary>
		public CellTopHeaderBase(string caption, ICellBehavior cellBehavior, ICellDraw cellDraw)
		{
			_value = caption;
			_cellBehavior = cellBehavior;
			_cellDraw = cellDraw;
			this.CanSelect = false;
			this.ReadOnly = true;
		}

		public CellTopHeaderBase(CellTopHeaderBase template) : base(template)
		{
		}

		public override ICell Clone()
		{
			return new CellTopHeaderBase(this);
		}

		#region Cell Appearance

		override public ICellDraw CellDraw
		{
			get
			{
				// Built on first read; setting null makes the next read build a new default.
				if (_cellDraw == null)
				{
					_cellDraw = new CellTopHeaderBaseDraw(this);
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
				if (_cellBehavior == null)
				{
					// This default supplies the header mouse handling for resizing, moving and
					// selecting columns.
					_cellBehavior = new CellTopHeaderBaseBehavior(this);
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
