/*
 * Exposes the event source of a COM object, reached through its IConnectionPointContainer, as
 * ordinary .NET events, one per handler type of IAnimationProxyEvents_Event. The first handler
 * added to any event looks up a single connection point and keeps it; later adds reuse it. Every
 * add, whatever the event, creates its own sink helper, registers it with Advise, stores the
 * returned cookie and the delegate in it, and appends it to one shared list. A remove searches
 * that list for a sink holding an equal delegate in that event's field, unregisters it with
 * Unadvise, and releases the connection point when it removes the list's only entry. All adds and
 * removes lock on the provider instance, so they run one at a time per provider.
 */
using System;
using System.Collections;
using System.Runtime.InteropServices;
using System.Runtime.InteropServices.ComTypes;

namespace Arena
{
	[ClassInterfaceAttribute(ClassInterfaceType.None)]
	internal sealed partial class IAnimationProxyEvents_EventProvider: IAnimationProxyEvents_Event, IDisposable
	{
		#region Private Members
		/// <summary>
		/// Source object passed to the constructor; Init asks it for the connection point each time
		/// the point has been released and a handler is added again.
		/// </summary>
		private IConnectionPointContainer m_ConnectionPointContainer;

		/// <summary>
		/// Every sink registered so far, across all events, each carrying one cookie and one
		/// delegate; null before the first add and again after the last remove, so removes check it
		/// before scanning.
		/// </summary>
		private ArrayList m_aEventSinkHelpers;


		/// <summary>
		/// Null means not yet connected or torn down; each add accessor tests it to decide whether
		/// Init must run first, and each remove that empties the list resets it.
		/// </summary>
		private IConnectionPoint m_ConnectionPoint;

		#endregion
		#region Constructor

		/// <summary>
		/// Only stores the source; no COM call happens until a handler is added. A source that does
		/// not implement IConnectionPointContainer makes the cast throw here, while a null source
		/// passes and fails later inside Init.
		/// </summary>
		public IAnimationProxyEvents_EventProvider(Object pObject)
		{
			m_ConnectionPointContainer = (IConnectionPointContainer)pObject;
		}

		#endregion
		#region IDisposable Members


		/// <summary>
		/// Runs the class's Finalize routine directly and then tells the garbage collector not to
		/// call the finalizer again, so the same cleanup does not run twice for this instance.
		/// </summary>
		public void Dispose()
		{
			Finalize();
			GC.SuppressFinalize(this);
		}
	
		#endregion
		#region IConnectionPoint Helper Methods

		/// <summary>
		/// Called lazily by any add accessor while no connection point is held. It asks the
		/// container for the connection point of the fixed interface identifier below, then starts
		/// a new empty sink list, so the list and the point are created together and later released
		/// together.
		/// </summary>
		private void Init()
		{
		  IConnectionPoint tmp = null;
	      Guid tmpGUID = new Guid(new byte[] { 0x00,0xac,0x53,
		                   0xec,0xc8,0x71,
						   0xe7,0x4a,0xb6,
				           0x11,0xd4,0x10,
						   0x76,0x77,0xc2,0xb7 });
		    // The interface identifier goes by ref because FindConnectionPoint's signature
		    // requires it; the point comes back through the temporary and is stored only after the
		    // call returns.
		    m_ConnectionPointContainer.FindConnectionPoint(ref tmpGUID,out tmp);
			m_ConnectionPoint = tmp;
		    // A new list is safe here because Init only runs while m_ConnectionPoint is null,
		    // which is either before any add or after a remove has already set the list to null.
		    m_aEventSinkHelpers = new System.Collections.ArrayList();
		}
		#endregion	
		#region IAnimationProxyEvents Members

		/// <summary>
		/// Each event below follows the same add and remove pattern; they differ only in which
		/// delegate field of the sink helper they set and later match, here m_TimeAdvanceDelegate.
		/// </summary>
		public event IAnimationProxyEvents_TimeAdvanceEventHandler TimeAdvance
		{		
			add
			{
				// Locking the provider keeps Init, Advise and the list update from interleaving
				// with another thread adding or removing a handler on any event of this object.
				lock(this)		
				{

					if( m_ConnectionPoint == null )
						Init();

					// A new sink per handler, even when the same delegate is added twice; each one
					// gets its own Advise registration and so its own cookie.
					IAnimationProxyEvents_SinkHelper aSink = new IAnimationProxyEvents_SinkHelper();
					Int32 iCookie = 0;
	    			// If Advise throws, the sink never reaches the list and no cookie is kept, so
	    			// nothing has to be undone.
	    			m_ConnectionPoint.Advise(aSink,out iCookie);
					// The cookie is the only handle Unadvise accepts, so it is stored on the sink
					// for the matching remove.
					aSink.m_dwCookie = iCookie;
					aSink.m_TimeAdvanceDelegate = value;
					m_aEventSinkHelpers.Add(aSink);
				}
			}
			// Removes at most one registration, the first sink in list order whose TimeAdvance
			// field equals value; a delegate that was never added, or a call after the list has
			// gone to null, changes nothing.
			remove
			{

				lock(this)		
				{

					if(m_aEventSinkHelpers != null)
					{
						// The count is read before removal so that cnt == 1 below means this
						// removal empties the list. The loop stops right after the one removal, so
						// the shift of later indexes never matters.
						Int32 cnt = m_aEventSinkHelpers.Count;
						Int32 index=0;
			
						for(index=0;index < cnt;index++)
						{
							IAnimationProxyEvents_SinkHelper aSink;
							aSink = (IAnimationProxyEvents_SinkHelper)m_aEventSinkHelpers[index];
							// The null test skips sinks created by other events, whose TimeAdvance
							// field was never set. Example: with list [A TimeAdvance, B Status, C
							// TimeAdvance], removing C checks A (unequal), skips B (null), then
							// matches at index 2.
							if(( aSink.m_TimeAdvanceDelegate != null ) &&
								(aSink.m_TimeAdvanceDelegate.Equals(value) == true))
							{
								// The entry leaves the list before Unadvise runs, so if Unadvise
								// throws the sink is already gone from the list.
								m_aEventSinkHelpers.RemoveAt(index);
								m_ConnectionPoint.Unadvise(aSink.m_dwCookie);									
								// Counts sinks from all events, not just this one. Example: one
								// Status sink and one TimeAdvance sink give cnt 2, so removing
								// either keeps the connection; removing the remaining one sees cnt
								// 1 and tears everything down.
								if(cnt == 1)
								{
									// Releasing the runtime wrapper and nulling both fields
									// returns the provider to its initial state, so the next add
									// of any event runs Init again.
									Marshal.ReleaseComObject(m_ConnectionPoint);
									m_ConnectionPoint = null;
									m_aEventSinkHelpers = null;
								}
								break;
							}
						}
					}
				}
			}
		}
		/// <summary>
		/// Same add and remove pattern as TimeAdvance, keyed on the sink's m_SetAttributeDelegate
		/// field.
		/// </summary>
		public event IAnimationProxyEvents_SetAttributeEventHandler SetAttribute
		{		
			add
			{
				lock(this)		
				{

					if( m_ConnectionPoint == null )
						Init();

					// Only m_SetAttributeDelegate is filled on this sink; its other delegate
					// fields stay null, which is how removes of other events skip it.
					IAnimationProxyEvents_SinkHelper aSink = new IAnimationProxyEvents_SinkHelper();
					Int32 iCookie = 0;
	    			m_ConnectionPoint.Advise(aSink,out iCookie);
					aSink.m_dwCookie = iCookie;
					aSink.m_SetAttributeDelegate = value;
					m_aEventSinkHelpers.Add(aSink);
				}
			}
			remove
			{

				lock(this)		
				{

					if(m_aEventSinkHelpers != null)
					{
						// Count of sinks across every event, read before removal; the loop breaks
						// after one match.
						Int32 cnt = m_aEventSinkHelpers.Count;
						Int32 index=0;
			
						for(index=0;index < cnt;index++)
						{
							IAnimationProxyEvents_SinkHelper aSink;
							aSink = (IAnimationProxyEvents_SinkHelper)m_aEventSinkHelpers[index];
							if(( aSink.m_SetAttributeDelegate != null ) &&
								(aSink.m_SetAttributeDelegate.Equals(value) == true))
							{
								m_aEventSinkHelpers.RemoveAt(index);
								m_ConnectionPoint.Unadvise(aSink.m_dwCookie);									
								if(cnt == 1)
								{
									Marshal.ReleaseComObject(m_ConnectionPoint);
									m_ConnectionPoint = null;
									m_aEventSinkHelpers = null;
								}
								break;
							}
						}
					}
				}
			}
		}
		/// <summary>
		/// Same pattern, keyed on m_StatusDelegate.
		/// </summary>
		public event IAnimationProxyEvents_StatusEventHandler Status
		{		
			add
			{
				lock(this)		
				{

					if( m_ConnectionPoint == null )
						Init();

					IAnimationProxyEvents_SinkHelper aSink = new IAnimationProxyEvents_SinkHelper();
					Int32 iCookie = 0;
	    			m_ConnectionPoint.Advise(aSink,out iCookie);
					aSink.m_dwCookie = iCookie;
					// A Status handler added twice is stored on two separate sinks, so two removes
					// are needed to drop both.
					aSink.m_StatusDelegate = value;
					m_aEventSinkHelpers.Add(aSink);
				}
			}
			remove
			{

				lock(this)		
				{

					if(m_aEventSinkHelpers != null)
					{
						Int32 cnt = m_aEventSinkHelpers.Count;
						Int32 index=0;
			
						for(index=0;index < cnt;index++)
						{
							IAnimationProxyEvents_SinkHelper aSink;
							aSink = (IAnimationProxyEvents_SinkHelper)m_aEventSinkHelpers[index];
							// Delegate equality decides the match, so a remove with a newly
							// created delegate for the same target and method still finds the
							// stored one.
							if(( aSink.m_StatusDelegate != null ) &&
								(aSink.m_StatusDelegate.Equals(value) == true))
							{
								m_aEventSinkHelpers.RemoveAt(index);
								m_ConnectionPoint.Unadvise(aSink.m_dwCookie);									
								if(cnt == 1)
								{
									Marshal.ReleaseComObject(m_ConnectionPoint);
									m_ConnectionPoint = null;
									m_aEventSinkHelpers = null;
								}
								break;
							}
						}
					}
				}
			}
		}
		/// <summary>
		/// Same pattern, keyed on m_InsertInQueueDelegate.
		/// </summary>
		public event IAnimationProxyEvents_InsertInQueueEventHandler InsertInQueue
		{		
			add
			{
				lock(this)		
				{

					if( m_ConnectionPoint == null )
						Init();

					IAnimationProxyEvents_SinkHelper aSink = new IAnimationProxyEvents_SinkHelper();
					Int32 iCookie = 0;
	    			// Reuses the connection point found by an earlier add of any event; only the
	    			// first add after construction or teardown triggers Init.
	    			m_ConnectionPoint.Advise(aSink,out iCookie);
					aSink.m_dwCookie = iCookie;
					aSink.m_InsertInQueueDelegate = value;
					m_aEventSinkHelpers.Add(aSink);
				}
			}
			remove
			{

				lock(this)		
				{

					if(m_aEventSinkHelpers != null)
					{
						Int32 cnt = m_aEventSinkHelpers.Count;
						Int32 index=0;
			
						for(index=0;index < cnt;index++)
						{
							IAnimationProxyEvents_SinkHelper aSink;
							aSink = (IAnimationProxyEvents_SinkHelper)m_aEventSinkHelpers[index];
							if(( aSink.m_InsertInQueueDelegate != null ) &&
								(aSink.m_InsertInQueueDelegate.Equals(value) == true))
							{
								m_aEventSinkHelpers.RemoveAt(index);
								m_ConnectionPoint.Unadvise(aSink.m_dwCookie);									
								// Tears down the shared connection only when this removal empties
								// the list, regardless of which event the removed sink belonged
								// to.
								if(cnt == 1)
								{
									Marshal.ReleaseComObject(m_ConnectionPoint);
									m_ConnectionPoint = null;
									m_aEventSinkHelpers = null;
								}
								break;
							}
						}
					}
				}
			}
		}
		/// <summary>
		/// Same pattern, keyed on m_RemoveFromQueueDelegate.
		/// </summary>
		public event IAnimationProxyEvents_RemoveFromQueueEventHandler RemoveFromQueue
		{		
			add
			{
				lock(this)		
				{

					if( m_ConnectionPoint == null )
						Init();

					IAnimationProxyEvents_SinkHelper aSink = new IAnimationProxyEvents_SinkHelper();
					Int32 iCookie = 0;
	    			m_ConnectionPoint.Advise(aSink,out iCookie);
					aSink.m_dwCookie = iCookie;
					aSink.m_RemoveFromQueueDelegate = value;
					m_aEventSinkHelpers.Add(aSink);
				}
			}
			remove
			{

				lock(this)		
				{

					if(m_aEventSinkHelpers != null)
					{
						Int32 cnt = m_aEventSinkHelpers.Count;
						Int32 index=0;
			
						for(index=0;index < cnt;index++)
						{
							IAnimationProxyEvents_SinkHelper aSink;
							aSink = (IAnimationProxyEvents_SinkHelper)m_aEventSinkHelpers[index];
							if(( aSink.m_RemoveFromQueueDelegate != null ) &&
								(aSink.m_RemoveFromQueueDelegate.Equals(value) == true))
							{
								m_aEventSinkHelpers.RemoveAt(index);
								m_ConnectionPoint.Unadvise(aSink.m_dwCookie);									
								if(cnt == 1)
								{
									Marshal.ReleaseComObject(m_ConnectionPoint);
									m_ConnectionPoint = null;
									m_aEventSinkHelpers = null;
								}
								break;
							}
						}
					}
				}
			}
		}
		/// <summary>
		/// Same pattern, keyed on m_InsertInStorageDelegate.
		/// </summary>
		public event IAnimationProxyEvents_InsertInStorageEventHandler InsertInStorage
		{		
			add
			{
				lock(this)		
				{

					if( m_ConnectionPoint == null )
						Init();

					IAnimationProxyEvents_SinkHelper aSink = new IAnimationProxyEvents_SinkHelper();
					Int32 iCookie = 0;
	    			m_ConnectionPoint.Advise(aSink,out iCookie);
					aSink.m_dwCookie = iCookie;
					aSink.m_InsertInStorageDelegate = value;
					// The sink joins the shared list only after Advise has returned a cookie.
					m_aEventSinkHelpers.Add(aSink);
				}
			}
			remove
			{

				lock(this)		
				{

					if(m_aEventSinkHelpers != null)
					{
						Int32 cnt = m_aEventSinkHelpers.Count;
						Int32 index=0;
			
						for(index=0;index < cnt;index++)
						{
							IAnimationProxyEvents_SinkHelper aSink;
							aSink = (IAnimationProxyEvents_SinkHelper)m_aEventSinkHelpers[index];
							if(( aSink.m_InsertInStorageDelegate != null ) &&
								(aSink.m_InsertInStorageDelegate.Equals(value) == true))
							{
								m_aEventSinkHelpers.RemoveAt(index);
								m_ConnectionPoint.Unadvise(aSink.m_dwCookie);									
								if(cnt == 1)
								{
									Marshal.ReleaseComObject(m_ConnectionPoint);
									m_ConnectionPoint = null;
									m_aEventSinkHelpers = null;
								}
								break;
							}
						}
					}
				}
			}
		}
		/// <summary>
		/// Same pattern, keyed on m_RemoveFromStorageDelegate.
		/// </summary>
		public event IAnimationProxyEvents_RemoveFromStorageEventHandler RemoveFromStorage
		{		
			add
			{
				lock(this)		
				{

					if( m_ConnectionPoint == null )
						Init();

					IAnimationProxyEvents_SinkHelper aSink = new IAnimationProxyEvents_SinkHelper();
					Int32 iCookie = 0;
	    			m_ConnectionPoint.Advise(aSink,out iCookie);
					aSink.m_dwCookie = iCookie;
					aSink.m_RemoveFromStorageDelegate = value;
					m_aEventSinkHelpers.Add(aSink);
				}
			}
			remove
			{

				lock(this)		
				{

					if(m_aEventSinkHelpers != null)
					{
						Int32 cnt = m_aEventSinkHelpers.Count;
						Int32 index=0;
			
						for(index=0;index < cnt;index++)
						{
							IAnimationProxyEvents_SinkHelper aSink;
							aSink = (IAnimationProxyEvents_SinkHelper)m_aEventSinkHelpers[index];
							if(( aSink.m_RemoveFromStorageDelegate != null ) &&
								(aSink.m_RemoveFromStorageDelegate.Equals(value) == true))
							{
								// Removal by index keeps list order for the sinks that remain, so
								// first-match order for later removes stays the order in which
								// handlers were added.
								m_aEventSinkHelpers.RemoveAt(index);
								m_ConnectionPoint.Unadvise(aSink.m_dwCookie);									
								if(cnt == 1)
								{
									Marshal.ReleaseComObject(m_ConnectionPoint);
									m_ConnectionPoint = null;
									m_aEventSinkHelpers = null;
								}
								break;
							}
						}
					}
				}
			}
		}
		/// <summary>
		/// Same pattern, keyed on m_ChangeResourceStateDelegate.
		/// </summary>
		public event IAnimationProxyEvents_ChangeResourceStateEventHandler ChangeResourceState
		{		
			add
			{
				lock(this)		
				{

					if( m_ConnectionPoint == null )
						Init();

					IAnimationProxyEvents_SinkHelper aSink = new IAnimationProxyEvents_SinkHelper();
					Int32 iCookie = 0;
	    			m_ConnectionPoint.Advise(aSink,out iCookie);
					aSink.m_dwCookie = iCookie;
					aSink.m_ChangeResourceStateDelegate = value;
					m_aEventSinkHelpers.Add(aSink);
				}
			}
			remove
			{

				lock(this)		
				{

					if(m_aEventSinkHelpers != null)
					{
						Int32 cnt = m_aEventSinkHelpers.Count;
						Int32 index=0;
			
						for(index=0;index < cnt;index++)
						{
							IAnimationProxyEvents_SinkHelper aSink;
							aSink = (IAnimationProxyEvents_SinkHelper)m_aEventSinkHelpers[index];
							if(( aSink.m_ChangeResourceStateDelegate != null ) &&
								(aSink.m_ChangeResourceStateDelegate.Equals(value) == true))
							{
								m_aEventSinkHelpers.RemoveAt(index);
								// The cookie stored at add time identifies exactly this sink's
								// registration; other sinks on the same connection point stay
								// registered.
								m_ConnectionPoint.Unadvise(aSink.m_dwCookie);									
								if(cnt == 1)
								{
									Marshal.ReleaseComObject(m_ConnectionPoint);
									m_ConnectionPoint = null;
									m_aEventSinkHelpers = null;
								}
								break;
							}
						}
					}
				}
			}
		}
		/// <summary>
		/// Same pattern, keyed on m_ChangeResourceEntityDelegate.
		/// </summary>
		public event IAnimationProxyEvents_ChangeResourceEntityEventHandler ChangeResourceEntity
		{		
			add
			{
				lock(this)		
				{

					if( m_ConnectionPoint == null )
						Init();

					IAnimationProxyEvents_SinkHelper aSink = new IAnimationProxyEvents_SinkHelper();
					Int32 iCookie = 0;
	    			// Each Advise call returns its own cookie from the connection point, so the
	    			// same delegate added twice gets two cookies.
	    			m_ConnectionPoint.Advise(aSink,out iCookie);
					aSink.m_dwCookie = iCookie;
					aSink.m_ChangeResourceEntityDelegate = value;
					m_aEventSinkHelpers.Add(aSink);
				}
			}
			remove
			{

				lock(this)		
				{

					if(m_aEventSinkHelpers != null)
					{
						Int32 cnt = m_aEventSinkHelpers.Count;
						Int32 index=0;
			
						for(index=0;index < cnt;index++)
						{
							IAnimationProxyEvents_SinkHelper aSink;
							aSink = (IAnimationProxyEvents_SinkHelper)m_aEventSinkHelpers[index];
							if(( aSink.m_ChangeResourceEntityDelegate != null ) &&
								(aSink.m_ChangeResourceEntityDelegate.Equals(value) == true))
							{
								m_aEventSinkHelpers.RemoveAt(index);
								m_ConnectionPoint.Unadvise(aSink.m_dwCookie);									
								if(cnt == 1)
								{
									Marshal.ReleaseComObject(m_ConnectionPoint);
									m_ConnectionPoint = null;
									m_aEventSinkHelpers = null;
								}
								break;
							}
						}
					}
				}
			}
		}
		/// <summary>
		/// Same pattern, keyed on m_stationDelegate; the lower-case name is used as it stands.
		/// </summary>
		public event IAnimationProxyEvents_stationEventHandler station
		{		
			add
			{
				lock(this)		
				{

					if( m_ConnectionPoint == null )
						Init();

					IAnimationProxyEvents_SinkHelper aSink = new IAnimationProxyEvents_SinkHelper();
					Int32 iCookie = 0;
	    			m_ConnectionPoint.Advise(aSink,out iCookie);
					aSink.m_dwCookie = iCookie;
					aSink.m_stationDelegate = value;
					m_aEventSinkHelpers.Add(aSink);
				}
			}
			remove
			{

				lock(this)		
				{

					if(m_aEventSinkHelpers != null)
					{
						Int32 cnt = m_aEventSinkHelpers.Count;
						Int32 index=0;
			
						for(index=0;index < cnt;index++)
						{
							IAnimationProxyEvents_SinkHelper aSink;
							aSink = (IAnimationProxyEvents_SinkHelper)m_aEventSinkHelpers[index];
							// Sinks added for other events have a null m_stationDelegate and are
							// passed over.
							if(( aSink.m_stationDelegate != null ) &&
								(aSink.m_stationDelegate.Equals(value) == true))
							{
								m_aEventSinkHelpers.RemoveAt(index);
								m_ConnectionPoint.Unadvise(aSink.m_dwCookie);									
								if(cnt == 1)
								{
									Marshal.ReleaseComObject(m_ConnectionPoint);
									m_ConnectionPoint = null;
									m_aEventSinkHelpers = null;
								}
								break;
							}
						}
					}
				}
			}
		}
		/// <summary>
		/// Same pattern, keyed on m_TransferDelegate.
		/// </summary>
		public event IAnimationProxyEvents_TransferEventHandler Transfer
		{		
			add
			{
				lock(this)		
				{

					if( m_ConnectionPoint == null )
						Init();

					IAnimationProxyEvents_SinkHelper aSink = new IAnimationProxyEvents_SinkHelper();
					Int32 iCookie = 0;
	    			m_ConnectionPoint.Advise(aSink,out iCookie);
					aSink.m_dwCookie = iCookie;
					aSink.m_TransferDelegate = value;
					m_aEventSinkHelpers.Add(aSink);
				}
			}
			remove
			{

				lock(this)		
				{

					if(m_aEventSinkHelpers != null)
					{
						Int32 cnt = m_aEventSinkHelpers.Count;
						Int32 index=0;
			
						for(index=0;index < cnt;index++)
						{
							IAnimationProxyEvents_SinkHelper aSink;
							aSink = (IAnimationProxyEvents_SinkHelper)m_aEventSinkHelpers[index];
							if(( aSink.m_TransferDelegate != null ) &&
								(aSink.m_TransferDelegate.Equals(value) == true))
							{
								m_aEventSinkHelpers.RemoveAt(index);
								m_ConnectionPoint.Unadvise(aSink.m_dwCookie);									
								// When this was the last sink, releasing and nulling the
								// connection point leaves m_ConnectionPointContainer as the only
								// COM reference still held.
								if(cnt == 1)
								{
									Marshal.ReleaseComObject(m_ConnectionPoint);
									m_ConnectionPoint = null;
									m_aEventSinkHelpers = null;
								}
								break;
							}
						}
					}
				}
			}
		}
		/// <summary>
		/// Same pattern, keyed on m_ChangeTransporterStateDelegate.
		/// </summary>
		public event IAnimationProxyEvents_ChangeTransporterStateEventHandler ChangeTransporterState
		{		
			add
			{
				lock(this)		
				{

					if( m_ConnectionPoint == null )
						Init();

					IAnimationProxyEvents_SinkHelper aSink = new IAnimationProxyEvents_SinkHelper();
					Int32 iCookie = 0;
	    			m_ConnectionPoint.Advise(aSink,out iCookie);
					aSink.m_dwCookie = iCookie;
					// The delegate is attached after Advise has returned, so a callback arriving
					// during the Advise call itself would find this field still null.
					aSink.m_ChangeTransporterStateDelegate = value;
					m_aEventSinkHelpers.Add(aSink);
				}
			}
			remove
			{

				lock(this)		
				{

					if(m_aEventSinkHelpers != null)
					{
						Int32 cnt = m_aEventSinkHelpers.Count;
						Int32 index=0;
			
						for(index=0;index < cnt;index++)
						{
							IAnimationProxyEvents_SinkHelper aSink;
							aSink = (IAnimationProxyEvents_SinkHelper)m_aEventSinkHelpers[index];
							if(( aSink.m_ChangeTransporterStateDelegate != null ) &&
								(aSink.m_ChangeTransporterStateDelegate.Equals(value) == true))
							{
								m_aEventSinkHelpers.RemoveAt(index);
								m_ConnectionPoint.Unadvise(aSink.m_dwCookie);									
								if(cnt == 1)
								{
									Marshal.ReleaseComObject(m_ConnectionPoint);
									m_ConnectionPoint = null;
									m_aEventSinkHelpers = null;
								}
								break;
							}
						}
					}
				}
			}
		}
		/// <summary>
		/// Same pattern, keyed on m_AccessConveyorDelegate.
		/// </summary>
		public event IAnimationProxyEvents_AccessConveyorEventHandler AccessConveyor
		{		
			add
			{
				lock(this)		
				{

					if( m_ConnectionPoint == null )
						Init();

					IAnimationProxyEvents_SinkHelper aSink = new IAnimationProxyEvents_SinkHelper();
					Int32 iCookie = 0;
	    			m_ConnectionPoint.Advise(aSink,out iCookie);
					aSink.m_dwCookie = iCookie;
					aSink.m_AccessConveyorDelegate = value;
					m_aEventSinkHelpers.Add(aSink);
				}
			}
			remove
			{

				lock(this)		
				{

					if(m_aEventSinkHelpers != null)
					{
						Int32 cnt = m_aEventSinkHelpers.Count;
						Int32 index=0;
			
						for(index=0;index < cnt;index++)
						{
							IAnimationProxyEvents_SinkHelper aSink;
							aSink = (IAnimationProxyEvents_SinkHelper)m_aEventSinkHelpers[index];
							// Only the first equal AccessConveyor delegate in the list is removed
							// per call; any duplicates stay registered.
							if(( aSink.m_AccessConveyorDelegate != null ) &&
								(aSink.m_AccessConveyorDelegate.Equals(value) == true))
							{
								m_aEventSinkHelpers.RemoveAt(index);
								m_ConnectionPoint.Unadvise(aSink.m_dwCookie);									
								if(cnt == 1)
								{
									Marshal.ReleaseComObject(m_ConnectionPoint);
									m_ConnectionPoint = null;
									m_aEventSinkHelpers = null;
								}
								break;
							}
						}
					}
				}
			}
		}
		/// <summary>
		/// Same pattern, keyed on m_ConveyDelegate.
		/// </summary>
		public event IAnimationProxyEvents_ConveyEventHandler Convey
		{		
			add
			{
				lock(this)		
				{

					if( m_ConnectionPoint == null )
						Init();

					IAnimationProxyEvents_SinkHelper aSink = new IAnimationProxyEvents_SinkHelper();
					Int32 iCookie = 0;
	    			m_ConnectionPoint.Advise(aSink,out iCookie);
					aSink.m_dwCookie = iCookie;
					aSink.m_ConveyDelegate = value;
					m_aEventSinkHelpers.Add(aSink);
				}
			}
			remove
			{

				lock(this)		
				{

					if(m_aEventSinkHelpers != null)
					{
						Int32 cnt = m_aEventSinkHelpers.Count;
						Int32 index=0;
			
						for(index=0;index < cnt;index++)
						{
							IAnimationProxyEvents_SinkHelper aSink;
							aSink = (IAnimationProxyEvents_SinkHelper)m_aEventSinkHelpers[index];
							if(( aSink.m_ConveyDelegate != null ) &&
								(aSink.m_ConveyDelegate.Equals(value) == true))
							{
								m_aEventSinkHelpers.RemoveAt(index);
								m_ConnectionPoint.Unadvise(aSink.m_dwCookie);									
								// Example: with Convey and Exit handlers both added, removing
								// Convey sees cnt 2 and keeps the connection for Exit.
								if(cnt == 1)
								{
									Marshal.ReleaseComObject(m_ConnectionPoint);
									m_ConnectionPoint = null;
									m_aEventSinkHelpers = null;
								}
								break;
							}
						}
					}
				}
			}
		}
		/// <summary>
		/// Same pattern, keyed on m_ExitDelegate.
		/// </summary>
		public event IAnimationProxyEvents_ExitEventHandler Exit
		{		
			add
			{
				lock(this)		
				{

					if( m_ConnectionPoint == null )
						Init();

					IAnimationProxyEvents_SinkHelper aSink = new IAnimationProxyEvents_SinkHelper();
					Int32 iCookie = 0;
	    			m_ConnectionPoint.Advise(aSink,out iCookie);
					aSink.m_dwCookie = iCookie;
					// Storing the delegate on the sink object is what ties this Exit handler to
					// its cookie for the later remove.
					aSink.m_ExitDelegate = value;
					m_aEventSinkHelpers.Add(aSink);
				}
			}
			remove
			{

				lock(this)		
				{

					if(m_aEventSinkHelpers != null)
					{
						Int32 cnt = m_aEventSinkHelpers.Count;
						Int32 index=0;
			
						for(index=0;index < cnt;index++)
						{
							IAnimationProxyEvents_SinkHelper aSink;
							aSink = (IAnimationProxyEvents_SinkHelper)m_aEventSinkHelpers[index];
							if(( aSink.m_ExitDelegate != null ) &&
								(aSink.m_ExitDelegate.Equals(value) == true))
							{
								m_aEventSinkHelpers.RemoveAt(index);
								m_ConnectionPoint.Unadvise(aSink.m_dwCookie);									
								if(cnt == 1)
								{
									Marshal.ReleaseComObject(m_ConnectionPoint);
									m_ConnectionPoint = null;
									m_aEventSinkHelpers = null;
								}
								break;
							}
						}
					}
				}
			}
		}
		/// <summary>
		/// Same pattern, keyed on m_AccumulateDelegate.
		/// </summary>
		public event IAnimationProxyEvents_AccumulateEventHandler Accumulate
		{		
			add
			{
				lock(this)		
				{

					if( m_ConnectionPoint == null )
						Init();

					IAnimationProxyEvents_SinkHelper aSink = new IAnimationProxyEvents_SinkHelper();
					Int32 iCookie = 0;
	    			m_ConnectionPoint.Advise(aSink,out iCookie);
					aSink.m_dwCookie = iCookie;
					aSink.m_AccumulateDelegate = value;
					m_aEventSinkHelpers.Add(aSink);
				}
			}
			remove
			{

				lock(this)		
				{

					if(m_aEventSinkHelpers != null)
					{
						Int32 cnt = m_aEventSinkHelpers.Count;
						Int32 index=0;
			
						for(index=0;index < cnt;index++)
						{
							IAnimationProxyEvents_SinkHelper aSink;
							aSink = (IAnimationProxyEvents_SinkHelper)m_aEventSinkHelpers[index];
							if(( aSink.m_AccumulateDelegate != null ) &&
								(aSink.m_AccumulateDelegate.Equals(value) == true))
							{
								m_aEventSinkHelpers.RemoveAt(index);
								m_ConnectionPoint.Unadvise(aSink.m_dwCookie);									
								if(cnt == 1)
								{
									// Releasing the wrapper after the final Unadvise means nothing
									// is still registered on the point when it is dropped.
									Marshal.ReleaseComObject(m_ConnectionPoint);
									m_ConnectionPoint = null;
									m_aEventSinkHelpers = null;
								}
								break;
							}
						}
					}
				}
			}
		}
		/// <summary>
		/// Same pattern, keyed on m_SetVelocityDelegate.
		/// </summary>
		public event IAnimationProxyEvents_SetVelocityEventHandler SetVelocity
		{		
			add
			{
				lock(this)		
				{

					if( m_ConnectionPoint == null )
						Init();

					IAnimationProxyEvents_SinkHelper aSink = new IAnimationProxyEvents_SinkHelper();
					Int32 iCookie = 0;
	    			m_ConnectionPoint.Advise(aSink,out iCookie);
					aSink.m_dwCookie = iCookie;
					aSink.m_SetVelocityDelegate = value;
					m_aEventSinkHelpers.Add(aSink);
				}
			}
			remove
			{

				lock(this)		
				{

					if(m_aEventSinkHelpers != null)
					{
						Int32 cnt = m_aEventSinkHelpers.Count;
						Int32 index=0;
			
						for(index=0;index < cnt;index++)
						{
							IAnimationProxyEvents_SinkHelper aSink;
							aSink = (IAnimationProxyEvents_SinkHelper)m_aEventSinkHelpers[index];
							// A sink is matched only through this one field, so a SetVelocity
							// remove cannot drop a sink registered for SetTranporterVelocity even
							// if the same delegate object were used for both.
							if(( aSink.m_SetVelocityDelegate != null ) &&
								(aSink.m_SetVelocityDelegate.Equals(value) == true))
							{
								m_aEventSinkHelpers.RemoveAt(index);
								m_ConnectionPoint.Unadvise(aSink.m_dwCookie);									
								if(cnt == 1)
								{
									Marshal.ReleaseComObject(m_ConnectionPoint);
									m_ConnectionPoint = null;
									m_aEventSinkHelpers = null;
								}
								break;
							}
						}
					}
				}
			}
		}
		/// <summary>
		/// Same pattern, keyed on m_AddGuidedDelegate.
		/// </summary>
		public event IAnimationProxyEvents_AddGuidedEventHandler AddGuided
		{		
			add
			{
				lock(this)		
				{

					if( m_ConnectionPoint == null )
						Init();

					IAnimationProxyEvents_SinkHelper aSink = new IAnimationProxyEvents_SinkHelper();
					Int32 iCookie = 0;
	    			m_ConnectionPoint.Advise(aSink,out iCookie);
					aSink.m_dwCookie = iCookie;
					aSink.m_AddGuidedDelegate = value;
					m_aEventSinkHelpers.Add(aSink);
				}
			}
			remove
			{

				lock(this)		
				{

					if(m_aEventSinkHelpers != null)
					{
						Int32 cnt = m_aEventSinkHelpers.Count;
						Int32 index=0;
			
						for(index=0;index < cnt;index++)
						{
							IAnimationProxyEvents_SinkHelper aSink;
							aSink = (IAnimationProxyEvents_SinkHelper)m_aEventSinkHelpers[index];
							if(( aSink.m_AddGuidedDelegate != null ) &&
								(aSink.m_AddGuidedDelegate.Equals(value) == true))
							{
								m_aEventSinkHelpers.RemoveAt(index);
								m_ConnectionPoint.Unadvise(aSink.m_dwCookie);									
								if(cnt == 1)
								{
									Marshal.ReleaseComObject(m_ConnectionPoint);
									m_ConnectionPoint = null;
									m_aEventSinkHelpers = null;
								}
								break;
							}
						}
					}
				}
			}
		}
		/// <summary>
		/// Same pattern, keyed on m_UpdateGuidedDelegate.
		/// </summary>
		public event IAnimationProxyEvents_UpdateGuidedEventHandler UpdateGuided
		{		
			add
			{
				lock(this)		
				{

					if( m_ConnectionPoint == null )
						Init();

					IAnimationProxyEvents_SinkHelper aSink = new IAnimationProxyEvents_SinkHelper();
					Int32 iCookie = 0;
	    			m_ConnectionPoint.Advise(aSink,out iCookie);
					aSink.m_dwCookie = iCookie;
					aSink.m_UpdateGuidedDelegate = value;
					m_aEventSinkHelpers.Add(aSink);
				}
			}
			remove
			{

				lock(this)		
				{

					if(m_aEventSinkHelpers != null)
					{
						Int32 cnt = m_aEventSinkHelpers.Count;
						Int32 index=0;
			
						for(index=0;index < cnt;index++)
						{
							IAnimationProxyEvents_SinkHelper aSink;
							aSink = (IAnimationProxyEvents_SinkHelper)m_aEventSinkHelpers[index];
							if(( aSink.m_UpdateGuidedDelegate != null ) &&
								(aSink.m_UpdateGuidedDelegate.Equals(value) == true))
							{
								m_aEventSinkHelpers.RemoveAt(index);
								m_ConnectionPoint.Unadvise(aSink.m_dwCookie);									
								// The lock held since the start of remove keeps an add from
								// reusing the connection point while it is being released here.
								if(cnt == 1)
								{
									Marshal.ReleaseComObject(m_ConnectionPoint);
									m_ConnectionPoint = null;
									m_aEventSinkHelpers = null;
								}
								break;
							}
						}
					}
				}
			}
		}
		/// <summary>
		/// Implemented explicitly so this event named Dispose does not clash with the public
		/// IDisposable.Dispose method; it is reachable only through an IAnimationProxyEvents_Event
		/// reference and keys on m_DisposeDelegate.
		/// </summary>
		event IAnimationProxyEvents_DisposeEventHandler IAnimationProxyEvents_Event.Dispose
		{		
			add
			{
				lock(this)		
				{

					if( m_ConnectionPoint == null )
						Init();

					IAnimationProxyEvents_SinkHelper aSink = new IAnimationProxyEvents_SinkHelper();
					Int32 iCookie = 0;
	    			m_ConnectionPoint.Advise(aSink,out iCookie);
					aSink.m_dwCookie = iCookie;
					// Works like every other add: a Dispose handler gets its own sink and cookie
					// in the shared list.
					aSink.m_DisposeDelegate = value;
					m_aEventSinkHelpers.Add(aSink);
				}
			}
			remove
			{

				lock(this)		
				{

					if(m_aEventSinkHelpers != null)
					{
						Int32 cnt = m_aEventSinkHelpers.Count;
						Int32 index=0;
			
						for(index=0;index < cnt;index++)
						{
							IAnimationProxyEvents_SinkHelper aSink;
							aSink = (IAnimationProxyEvents_SinkHelper)m_aEventSinkHelpers[index];
							if(( aSink.m_DisposeDelegate != null ) &&
								(aSink.m_DisposeDelegate.Equals(value) == true))
							{
								m_aEventSinkHelpers.RemoveAt(index);
								m_ConnectionPoint.Unadvise(aSink.m_dwCookie);									
								if(cnt == 1)
								{
									Marshal.ReleaseComObject(m_ConnectionPoint);
									m_ConnectionPoint = null;
									m_aEventSinkHelpers = null;
								}
								break;
							}
						}
					}
				}
			}
		}
		/// <summary>
		/// Same pattern, keyed on m_ChangeConveyorOwnerDelegate.
		/// </summary>
		public event IAnimationProxyEvents_ChangeConveyorOwnerEventHandler ChangeConveyorOwner
		{		
			add
			{
				lock(this)		
				{

					if( m_ConnectionPoint == null )
						Init();

					IAnimationProxyEvents_SinkHelper aSink = new IAnimationProxyEvents_SinkHelper();
					Int32 iCookie = 0;
	    			m_ConnectionPoint.Advise(aSink,out iCookie);
					aSink.m_dwCookie = iCookie;
					aSink.m_ChangeConveyorOwnerDelegate = value;
					m_aEventSinkHelpers.Add(aSink);
				}
			}
			remove
			{

				lock(this)		
				{

					if(m_aEventSinkHelpers != null)
					{
						Int32 cnt = m_aEventSinkHelpers.Count;
						Int32 index=0;
			
						for(index=0;index < cnt;index++)
						{
							IAnimationProxyEvents_SinkHelper aSink;
							aSink = (IAnimationProxyEvents_SinkHelper)m_aEventSinkHelpers[index];
							if(( aSink.m_ChangeConveyorOwnerDelegate != null ) &&
								(aSink.m_ChangeConveyorOwnerDelegate.Equals(value) == true))
							{
								m_aEventSinkHelpers.RemoveAt(index);
								// Unadvise takes the cookie kept on the sink, not the delegate,
								// because the connection point only knows registrations by cookie.
								m_ConnectionPoint.Unadvise(aSink.m_dwCookie);									
								if(cnt == 1)
								{
									Marshal.ReleaseComObject(m_ConnectionPoint);
									m_ConnectionPoint = null;
									m_aEventSinkHelpers = null;
								}
								break;
							}
						}
					}
				}
			}
		}
		/// <summary>
		/// Same pattern, keyed on m_InitResourceDelegate.
		/// </summary>
		public event IAnimationProxyEvents_InitResourceEventHandler InitResource
		{		
			add
			{
				lock(this)		
				{

					// After a full teardown, this check sends the next add back through Init,
					// which finds the connection point again and starts a new list.
					if( m_ConnectionPoint == null )
						Init();

					IAnimationProxyEvents_SinkHelper aSink = new IAnimationProxyEvents_SinkHelper();
					Int32 iCookie = 0;
	    			m_ConnectionPoint.Advise(aSink,out iCookie);
					aSink.m_dwCookie = iCookie;
					aSink.m_InitResourceDelegate = value;
					m_aEventSinkHelpers.Add(aSink);
				}
			}
			remove
			{

				lock(this)		
				{

					if(m_aEventSinkHelpers != null)
					{
						Int32 cnt = m_aEventSinkHelpers.Count;
						Int32 index=0;
			
						for(index=0;index < cnt;index++)
						{
							IAnimationProxyEvents_SinkHelper aSink;
							aSink = (IAnimationProxyEvents_SinkHelper)m_aEventSinkHelpers[index];
							if(( aSink.m_InitResourceDelegate != null ) &&
								(aSink.m_InitResourceDelegate.Equals(value) == true))
							{
								m_aEventSinkHelpers.RemoveAt(index);
								m_ConnectionPoint.Unadvise(aSink.m_dwCookie);									
								if(cnt == 1)
								{
									Marshal.ReleaseComObject(m_ConnectionPoint);
									m_ConnectionPoint = null;
									m_aEventSinkHelpers = null;
								}
								break;
							}
						}
					}
				}
			}
		}
		/// <summary>
		/// Same pattern, keyed on m_InitTransporterDelegate.
		/// </summary>
		public event IAnimationProxyEvents_InitTransporterEventHandler InitTransporter
		{		
			add
			{
				lock(this)		
				{

					if( m_ConnectionPoint == null )
						Init();

					IAnimationProxyEvents_SinkHelper aSink = new IAnimationProxyEvents_SinkHelper();
					Int32 iCookie = 0;
	    			m_ConnectionPoint.Advise(aSink,out iCookie);
					aSink.m_dwCookie = iCookie;
					aSink.m_InitTransporterDelegate = value;
					m_aEventSinkHelpers.Add(aSink);
				}
			}
			remove
			{

				lock(this)		
				{

					if(m_aEventSinkHelpers != null)
					{
						Int32 cnt = m_aEventSinkHelpers.Count;
						Int32 index=0;
			
						for(index=0;index < cnt;index++)
						{
							IAnimationProxyEvents_SinkHelper aSink;
							aSink = (IAnimationProxyEvents_SinkHelper)m_aEventSinkHelpers[index];
							if(( aSink.m_InitTransporterDelegate != null ) &&
								(aSink.m_InitTransporterDelegate.Equals(value) == true))
							{
								m_aEventSinkHelpers.RemoveAt(index);
								m_ConnectionPoint.Unadvise(aSink.m_dwCookie);									
								if(cnt == 1)
								{
									Marshal.ReleaseComObject(m_ConnectionPoint);
									m_ConnectionPoint = null;
									m_aEventSinkHelpers = null;
								}
								break;
							}
						}
					}
				}
			}
		}
		/// <summary>
		/// Same pattern, keyed on m_InitGuidedDelegate.
		/// </summary>
		public event IAnimationProxyEvents_InitGuidedEventHandler InitGuided
		{		
			add
			{
				lock(this)		
				{

					if( m_ConnectionPoint == null )
						Init();

					IAnimationProxyEvents_SinkHelper aSink = new IAnimationProxyEvents_SinkHelper();
					Int32 iCookie = 0;
	    			m_ConnectionPoint.Advise(aSink,out iCookie);
					aSink.m_dwCookie = iCookie;
					aSink.m_InitGuidedDelegate = value;
					m_aEventSinkHelpers.Add(aSink);
				}
			}
			remove
			{

				lock(this)		
				{

					if(m_aEventSinkHelpers != null)
					{
						Int32 cnt = m_aEventSinkHelpers.Count;
						Int32 index=0;
			
						for(index=0;index < cnt;index++)
						{
							IAnimationProxyEvents_SinkHelper aSink;
							aSink = (IAnimationProxyEvents_SinkHelper)m_aEventSinkHelpers[index];
							// Sinks from other events, such as AddGuided or UpdateGuided, leave
							// this field null and are skipped.
							if(( aSink.m_InitGuidedDelegate != null ) &&
								(aSink.m_InitGuidedDelegate.Equals(value) == true))
							{
								m_aEventSinkHelpers.RemoveAt(index);
								m_ConnectionPoint.Unadvise(aSink.m_dwCookie);									
								if(cnt == 1)
								{
									Marshal.ReleaseComObject(m_ConnectionPoint);
									m_ConnectionPoint = null;
									m_aEventSinkHelpers = null;
								}
								break;
							}
						}
					}
				}
			}
		}
		/// <summary>
		/// Same pattern, keyed on m_SetTranporterVelocityDelegate; the spelling is used as it
		/// stands.
		/// </summary>
		public event IAnimationProxyEvents_SetTranporterVelocityEventHandler SetTranporterVelocity
		{		
			add
			{
				lock(this)		
				{

					if( m_ConnectionPoint == null )
						Init();

					IAnimationProxyEvents_SinkHelper aSink = new IAnimationProxyEvents_SinkHelper();
					Int32 iCookie = 0;
	    			m_ConnectionPoint.Advise(aSink,out iCookie);
					aSink.m_dwCookie = iCookie;
					aSink.m_SetTranporterVelocityDelegate = value;
					m_aEventSinkHelpers.Add(aSink);
				}
			}
			remove
			{

				lock(this)		
				{

					if(m_aEventSinkHelpers != null)
					{
						Int32 cnt = m_aEventSinkHelpers.Count;
						Int32 index=0;
			
						for(index=0;index < cnt;index++)
						{
							IAnimationProxyEvents_SinkHelper aSink;
							aSink = (IAnimationProxyEvents_SinkHelper)m_aEventSinkHelpers[index];
							if(( aSink.m_SetTranporterVelocityDelegate != null ) &&
								(aSink.m_SetTranporterVelocityDelegate.Equals(value) == true))
							{
								m_aEventSinkHelpers.RemoveAt(index);
								m_ConnectionPoint.Unadvise(aSink.m_dwCookie);									
								if(cnt == 1)
								{
									Marshal.ReleaseComObject(m_ConnectionPoint);
									m_ConnectionPoint = null;
									m_aEventSinkHelpers = null;
								}
								break;
							}
						}
					}
				}
			}
		}
		/// <summary>
		/// Same pattern, keyed on m_CopyPictureDelegate.
		/// </summary>
		public event IAnimationProxyEvents_CopyPictureEventHandler CopyPicture
		{		
			add
			{
				lock(this)		
				{

					if( m_ConnectionPoint == null )
						Init();

					IAnimationProxyEvents_SinkHelper aSink = new IAnimationProxyEvents_SinkHelper();
					Int32 iCookie = 0;
	    			m_ConnectionPoint.Advise(aSink,out iCookie);
					aSink.m_dwCookie = iCookie;
					aSink.m_CopyPictureDelegate = value;
					m_aEventSinkHelpers.Add(aSink);
				}
			}
			remove
			{

				lock(this)		
				{

					if(m_aEventSinkHelpers != null)
					{
						Int32 cnt = m_aEventSinkHelpers.Count;
						Int32 index=0;
			
						for(index=0;index < cnt;index++)
						{
							IAnimationProxyEvents_SinkHelper aSink;
							aSink = (IAnimationProxyEvents_SinkHelper)m_aEventSinkHelpers[index];
							if(( aSink.m_CopyPictureDelegate != null ) &&
								(aSink.m_CopyPictureDelegate.Equals(value) == true))
							{
								m_aEventSinkHelpers.RemoveAt(index);
								m_ConnectionPoint.Unadvise(aSink.m_dwCookie);									
								// As in every remove here, cnt is the total list size before this
								// removal, so 1 means the list is now empty.
								if(cnt == 1)
								{
									Marshal.ReleaseComObject(m_ConnectionPoint);
									m_ConnectionPoint = null;
									m_aEventSinkHelpers = null;
								}
								break;
							}
						}
					}
				}
			}
		}
		/// <summary>
		/// Same pattern, keyed on m_MoveResourceDelegate.
		/// </summary>
		public event IAnimationProxyEvents_MoveResourceEventHandler MoveResource
		{		
			add
			{
				lock(this)		
				{

					if( m_ConnectionPoint == null )
						Init();

					IAnimationProxyEvents_SinkHelper aSink = new IAnimationProxyEvents_SinkHelper();
					Int32 iCookie = 0;
	    			m_ConnectionPoint.Advise(aSink,out iCookie);
					aSink.m_dwCookie = iCookie;
					aSink.m_MoveResourceDelegate = value;
					m_aEventSinkHelpers.Add(aSink);
				}
			}
			remove
			{

				lock(this)		
				{

					if(m_aEventSinkHelpers != null)
					{
						Int32 cnt = m_aEventSinkHelpers.Count;
						Int32 index=0;
			
						for(index=0;index < cnt;index++)
						{
							IAnimationProxyEvents_SinkHelper aSink;
							aSink = (IAnimationProxyEvents_SinkHelper)m_aEventSinkHelpers[index];
							if(( aSink.m_MoveResourceDelegate != null ) &&
								(aSink.m_MoveResourceDelegate.Equals(value) == true))
							{
								m_aEventSinkHelpers.RemoveAt(index);
								m_ConnectionPoint.Unadvise(aSink.m_dwCookie);									
								if(cnt == 1)
								{
									Marshal.ReleaseComObject(m_ConnectionPoint);
									m_ConnectionPoint = null;
									m_aEventSinkHelpers = null;
								}
								break;
							}
						}
					}
				}
			}
		}
		/// <summary>
		/// Same pattern, keyed on m_StatusErrorDelegate; it is separate from Status, so a handler
		/// removed from one event never drops a sink registered through the other.
		/// </summary>
		public event IAnimationProxyEvents_StatusErrorEventHandler StatusError
		{		
			add
			{
				lock(this)		
				{

					if( m_ConnectionPoint == null )
						Init();

					IAnimationProxyEvents_SinkHelper aSink = new IAnimationProxyEvents_SinkHelper();
					Int32 iCookie = 0;
	    			m_ConnectionPoint.Advise(aSink,out iCookie);
					aSink.m_dwCookie = iCookie;
					aSink.m_StatusErrorDelegate = value;
					m_aEventSinkHelpers.Add(aSink);
				}
			}
			remove
			{

				lock(this)		
				{

					if(m_aEventSinkHelpers != null)
					{
						Int32 cnt = m_aEventSinkHelpers.Count;
						Int32 index=0;
			
						for(index=0;index < cnt;index++)
						{
							IAnimationProxyEvents_SinkHelper aSink;
							aSink = (IAnimationProxyEvents_SinkHelper)m_aEventSinkHelpers[index];
							if(( aSink.m_StatusErrorDelegate != null ) &&
								(aSink.m_StatusErrorDelegate.Equals(value) == true))
							{
								m_aEventSinkHelpers.RemoveAt(index);
								m_ConnectionPoint.Unadvise(aSink.m_dwCookie);									
								// Removing the last StatusError handler ends the connection only
								// if no handler of any other event is still in the list.
								if(cnt == 1)
								{
									Marshal.ReleaseComObject(m_ConnectionPoint);
									m_ConnectionPoint = null;
									m_aEventSinkHelpers = null;
								}
								break;
							}
						}
					}
				}
			}
		}
		#endregion
	}
}
