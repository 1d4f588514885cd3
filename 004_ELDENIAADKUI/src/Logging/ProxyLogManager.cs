/*
 * Hands log items straight to ItemAdded subscribers instead of storing them, and optionally passes
 * each batch through a filter first so that only the items it keeps are announced. BeginUpdate
 * switches into a batching state in which added items only collect in a cache list, unfiltered.
 * EndUpdate sends the whole cache through AddItemRange as one filtered batch, and CancelUpdate
 * throws the cache away. NavigateItem hands an item's navigation info to the navigation service
 * and raises ItemNavigated when that succeeds.
 */
using System;
using System.Collections;

using ELDENIA.ADK.UI.Navigation;

namespace ELDENIA.ADK.UI.Logging
{
	public class ProxyLogManager : ILogManager
	{
		#region Construction and Finalization

		public ProxyLogManager()
			: this(null)
		{
		}
		/// <summary>
		/// The filter may be null, in which case every added item is announced unchanged.
		/// </summary>
		public ProxyLogManager(IFilter filter)
		{
			m_filter = filter;
		}

		#endregion

		#region ILogManager Members

		#region Properties

		public LogItemsCollection Items
		{
			get
			{
				return m_LogItems;
			}
		}

		public IFilter Filter
		{
			get
			{
				return m_filter;
			}
			set
			{
				m_filter = value;
			}
		}

		public bool IsUpdating
		{
			get
			{
				return m_IsUpdating;
			}
		}

		public INavigationService NavigationService
		{
			get
			{
				return m_NavigationService;
			}
			set
			{
				m_NavigationService = value;
			}
		}
		#endregion

		#region ILogManager Public Members
		/// <summary>
		/// The returned index stays -1 on both paths.
		/// </summary>
		public virtual int AddItem( LogItemBase logItem )
		{
			int index = -1;

			// While batching, the item is cached without filtering; the filter runs later, when
			// SubmitCachedItems replays the cache through AddItemRange.
			if ( IsUpdatingInternal )
			{
				m_LogItemsCache.Add( logItem );
			}
			else
			{
				// The single item is wrapped in an array so that the filter's range method can be
				// reused for it.
				LogItemBase[] logItemsArray = new LogItemBase[] {logItem};

				if ( Filter != null )
				{
					logItemsArray = Filter.FilterItemRange( logItemsArray );
				}

				// A filter may return null or an empty array to drop the item, and in either case
				// no event is raised.
				if ( logItemsArray != null && logItemsArray.Length > 0 )
				{
					OnItemAdded( new ItemAddedArgs( logItemsArray ) );
				}
			}

			return index;
		}
		
		public virtual int AddItem( string text )
		{
			return AddItem( new TextLogItem( text ) );
		}
		
		/// <summary>
		/// Follows the same two paths as AddItem, but for a whole array, which reaches listeners as
		/// one ItemAdded event.
		/// </summary>
		public virtual void AddItemRange( LogItemBase[] logItems )
		{
			if ( IsUpdatingInternal )
			{
				m_LogItemsCache.AddRange( logItems );
			}
			else
			{
				if ( Filter != null )
				{
					logItems = Filter.FilterItemRange( logItems );
				}
				
				if ( logItems != null && logItems.Length > 0 )
				{
					OnItemAdded( new ItemAddedArgs( logItems ) );
				}
			}
		}

		public virtual void Clear()
		{
			// Passing false empties the cache but keeps the list, so an update that is still in
			// progress goes on collecting items.
			ClearCachedItems( false );

			OnCleared( new EventArgs() );
		}
		public virtual void ClearByType( Type itemType )
		{
		}

		/// <summary>
		/// The setter creates a fresh cache only when the state actually changes, so a second
		/// BeginUpdate keeps the current cache, and a single EndUpdate ends the batch.
		/// </summary>
		public void BeginUpdate()
		{
			IsUpdatingInternal = true;
		}
		
		/// <summary>
		/// Turning the flag off makes the setter flush the cache as one filtered batch.
		/// </summary>
		public void EndUpdate()
		{
			if ( IsUpdatingInternal )
			{
				IsUpdatingInternal = false;
			}
		}

		public void CancelUpdate()
		{
			// The cache is dropped before the flag is cleared, so the setter's SubmitCachedItems
			// finds null and announces nothing; in the reverse order, the cancelled items would be
			// sent.
			ClearCachedItems( true );

			if ( IsUpdatingInternal )
			{
				IsUpdatingInternal = false;
			}
		}

		public bool NavigateItem(LogItemBase item)
		{
			if (m_NavigationService == null )
			{
				throw new Exception("Cannot navigate item because NavigationService is null.");
			}

			if (item.CanNavigate == false )
			{
				throw new Exception("Cannot navigate item '" + item.ToString() + "' because it contains no navigation information.");
			}

			// Rewinding to the first segment makes navigation start from the beginning, whatever
			// earlier calls did to the segment position.
			item.NavigationInfo.MoveToFirstSegment();
			bool succeeded  = m_NavigationService.NavigateObject(item.NavigationInfo);
			if (succeeded)
			{
				OnItemNavigated(new ItemInfoArgs( item ));
			}

			return succeeded;

		}
		public virtual void RemoveItem( int index )
		{
		}
	
		public virtual void RemoveItem( LogItemBase logItem )
		{
		}

		#endregion

		#endregion

		#region ILogManager Events
		
		public event ItemInfoHandler ItemNavigated;
		public event ItemAddedHandler ItemAdded;
		public event EventHandler Cleared;
		public event ItemInfoHandler BeforeItemRemoved;

		#endregion

		#region ILogManager Event Wrappers
		
		protected virtual void OnItemNavigated(ItemInfoArgs args)
		{
			if(ItemNavigated != null)
			{
				ItemNavigated(this, args);
			}
		}
		
		protected virtual void OnItemAdded( ItemAddedArgs args )
		{
			if(ItemAdded != null)
			{
				ItemAdded(this, args);
			}
		}

		protected virtual void OnCleared( EventArgs args )
		{
			if(Cleared != null)
			{
				Cleared(this, args);
			}
		}
		
		protected virtual void OnBeforeItemRemoved( ItemInfoArgs args )
		{
			if(BeforeItemRemoved != null)
			{
				BeforeItemRemoved(this, args);
			}
		}

		#endregion

		#region Protected Properties

		protected virtual bool IsUpdatingInternal
		{
			get
			{
				return m_IsUpdating;
			}
			set
			{
				if ( m_IsUpdating != value )
				{
					// The flag is changed before SubmitCachedItems runs, so AddItemRange sees
					// batching as off and raises the event instead of putting the items back into
					// the cache.
					m_IsUpdating = value;

					if ( value )
					{
						m_LogItemsCache = new ArrayList();
					}
					else
					{
						SubmitCachedItems();
					}
				}
			}
		}

		#endregion

		#region Protected Members
		
		/// <summary>
		/// Copies the cache into a typed array, sends it through AddItemRange, and then sets the
		/// cache to null. An empty cache raises no event but is still dropped.
		/// </summary>
		protected void SubmitCachedItems()
		{
			if ( m_LogItemsCache != null )
			{
				if ( m_LogItemsCache.Count > 0 )
				{
					LogItemBase[] logItems = (LogItemBase[])m_LogItemsCache.ToArray( typeof( LogItemBase ) );
			
					AddItemRange( logItems );
				}

				ClearCachedItems( true );
			}
		}

		/// <summary>
		/// With true the list is also released (set to null); with false it stays in place but is
		/// empty.
		/// </summary>
		protected void ClearCachedItems( bool cancelCache )
		{
			if ( m_LogItemsCache != null )
			{
				m_LogItemsCache.Clear();
			}

			if ( cancelCache )
			{
				m_LogItemsCache = null;
			}
		}

		#endregion

		#region Fields

		protected LogItemsCollection m_LogItems;
		/// <summary>
		/// This is null outside an update, and holds a list only between BeginUpdate and EndUpdate
		/// or CancelUpdate.
		/// </summary>
		protected ArrayList m_LogItemsCache;
		protected INavigationService m_NavigationService;
		protected bool m_IsUpdating;
		protected IFilter m_filter;

		#endregion
	}
}
