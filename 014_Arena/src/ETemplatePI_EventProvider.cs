/*
 * Attaches event sinks to a COM object through its connection point container. The constructor
 * only stores the container; Init then looks up the connection point by interface ID and creates
 * the list that holds sink helpers.
 */
using System;
using System.Runtime.InteropServices;
using System.Runtime.InteropServices.ComTypes;
using System.Collections;
namespace Arena {

	internal sealed partial class ETemplatePI_EventProvider : ETemplatePI_Event , IDisposable
	{
		private IConnectionPointContainer m_ConnectionPointContainer;
		private ArrayList m_aEventSinkHelpers;
		private IConnectionPoint m_ConnectionPoint;

		private void Init()
		{
			IConnectionPoint tmpConnectionPoint = null;
			Guid IID_ConnectionPoint = new Guid( "26203014-1D20-11D0-B2B5-0020AF6D0CAD" );

			m_ConnectionPointContainer.FindConnectionPoint( 
				ref IID_ConnectionPoint, out tmpConnectionPoint);

			m_ConnectionPoint = (IConnectionPoint) tmpConnectionPoint;

			m_aEventSinkHelpers = new ArrayList();		
		}

		public ETemplatePI_EventProvider( Object RCW )
		{
			// The cast throws InvalidCastException if the object is not a connection point
			// container.
			m_ConnectionPointContainer = (IConnectionPointContainer) RCW;
		}

		public void Dispose()
		{
			Finalize();
			// Cleanup has already run, so the collector skips finalizing this object.
			GC.SuppressFinalize( this );
		}
	}

}
