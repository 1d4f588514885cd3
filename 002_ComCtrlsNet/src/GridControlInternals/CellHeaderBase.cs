/*
 * Header cells for the grid are read-only, unselectable cells whose value is the caption. They
 * create a header drawer and a header behavior on first use unless one was passed in.
 */
namespace ComCtrlsNet.GridControlInternals
{
	public class CellHeaderBase : CellBase
	{
		public CellHeaderBase()
		{
			this.CanSelect = false;
			this.ReadOnly = true;
		}

		public CellHeaderBase(string caption) : this(caption, null, null)
		{
		}
		public CellHeaderBase(string caption, ICellBehavior cellBehavior, ICellDraw cellDraw)
		{
			this._value = caption;
			this._cellBehavior = cellBehavior;
			this._cellDraw = cellDraw;
			this.CanSelect = false;
			this.ReadOnly = true;
		}
		
		public CellHeaderBase(CellHeaderBase template) : base(template)
		{
		}

		/// <summary>
		/// Does nothing, so calling Clear leaves the caption in place.
		/// </summary>
		public override void Clear() 
		{
		}
        
		public override ICell Clone()
		{
			return new CellHeaderBase(this);
		}

		public override ICellDraw CellDraw
		{
			get 
			{
				// The drawer is created lazily and cached, so later gets return the same instance
				// until the setter replaces it.
				if (_cellDraw == null) _cellDraw = new CellHeaderBaseDraw(this);
				return _cellDraw;
			}
			set { _cellDraw = value; }
		}

		public override ICellBehavior CellBehavior
		{
			get 
			{
				if (this._cellBehavior == null)
					this._cellBehavior = new CellHeaderBaseBehavior(this);
				return this._cellBehavior;
			}
			set { _cellBehavior = value; }
		}
	}
}
