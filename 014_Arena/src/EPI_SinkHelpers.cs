/*
 * Defines two sealed sink classes that implement the ETemplatePI and EModelPI interfaces, so that
 * calls arriving through those interfaces can reach managed code. The model sink keeps one public
 * delegate field per interface method. Each method checks its field for null and, if it is set,
 * forwards its arguments to it, so a subscriber attaches by assigning the field. Both classes
 * carry a public integer cookie that starts at zero and is left for other code to set and read.
 */
namespace Arena {
	/// <summary>
	/// ClassInterfaceType.None keeps COM from generating a class interface, so COM clients see only
	/// the implemented ETemplatePI interface; FHidden marks the type as hidden in the type library.
	/// </summary>
	[System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.None),
	System.Runtime.InteropServices.TypeLibType(System.Runtime.InteropServices.TypeLibTypeFlags.FHidden)]
	public sealed class ETemplatePI_SinkHelper : ETemplatePI {
		/// <summary>
		/// Internal, so only code in this assembly can create a sink; the cookie starts at zero
		/// until the owner stores a value.
		/// </summary>
		internal ETemplatePI_SinkHelper() {
			m_dwCookie = 0;
		}
		/// <summary>
		/// Public and mutable so the code that creates the sink can store and later read its
		/// connection value; nothing in this class reads it.
		/// </summary>
		public int m_dwCookie;
	}

	/// <summary>
	/// Same COM attributes as the template sink: only the EModelPI interface is exposed and the
	/// type is hidden from type library browsers.
	/// </summary>
	[System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.None),
	System.Runtime.InteropServices.TypeLibType(System.Runtime.InteropServices.TypeLibTypeFlags.FHidden)]
	public sealed class EModelPI_SinkHelper : EModelPI {
		/// <summary>
		/// One delegate per interface method, each invoked by the method of the matching name.
		/// Assigning a field replaces the previous handler, and a combined multicast delegate runs
		/// every handler it holds.
		/// </summary>
		public EModelPI_DocumentOpenEventHandler m_DocumentOpenDelegate;
		public EModelPI_DocumentSaveEventHandler m_DocumentSaveDelegate;
		public EModelPI_RunBeginEventHandler m_RunBeginDelegate;
		public EModelPI_RunBeginSimulationEventHandler m_RunBeginSimulationDelegate;
		public EModelPI_RunBeginReplicationEventHandler m_RunBeginReplicationDelegate;
		public EModelPI_RunEndReplicationEventHandler m_RunEndReplicationDelegate;
		public EModelPI_RunEndSimulationEventHandler m_RunEndSimulationDelegate;
		public EModelPI_RunEndEventHandler m_RunEndDelegate;
		public EModelPI_RunStepEventHandler m_RunStepDelegate;
		public EModelPI_RunPauseEventHandler m_RunPauseDelegate;
		public EModelPI_RunResumeEventHandler m_RunResumeDelegate;
		public EModelPI_RunFastForwardEventHandler m_RunFastForwardDelegate;
		public EModelPI_RunRestartEventHandler m_RunRestartDelegate;
		public EModelPI_RunBreakEventHandler m_RunBreakDelegate;
		public EModelPI_OnKeystrokeEventHandler m_OnKeystrokeDelegate;
		public EModelPI_OnFileReadEventHandler m_OnFileReadDelegate;
		public EModelPI_OnFileWriteEventHandler m_OnFileWriteDelegate;
		public EModelPI_OnFileCloseEventHandler m_OnFileCloseDelegate;
		public EModelPI_OnClearStatisticsEventHandler m_OnClearStatisticsDelegate;
		public EModelPI_UserContinuousEquationsEventHandler m_UserContinuousEquationsDelegate;
		public EModelPI_UserFunctionEventHandler m_UserFunctionDelegate;
		public EModelPI_UserRuleEventHandler m_UserRuleDelegate;
		public EModelPI_RealTimeInitializeEventHandler m_RealTimeInitializeDelegate;
		public EModelPI_RealTimeSendEventHandler m_RealTimeSendDelegate;
		public EModelPI_RealTimeReceiveEventHandler m_RealTimeReceiveDelegate;
		public EModelPI_RealTimeTerminateEventHandler m_RealTimeTerminateDelegate;
		public EModelPI_SimanErrorEventHandler m_SimanErrorDelegate;
		public EModelPI_RealTimeInitializeMaxTimeAdvanceEventHandler m_RealTimeInitializeMaxTimeAdvanceDelegate;
		public EModelPI_RealTimeGetMaxTimeAdvanceEventHandler m_RealTimeGetMaxTimeAdvanceDelegate;
		public EModelPI_OnFileReadAsVariantEventHandler m_OnFileReadAsVariantDelegate;
		public EModelPI_OnFileWriteAsVariantEventHandler m_OnFileWriteAsVariantDelegate;
		/// <summary>
		/// Every handler starts null, so each interface method does nothing until its field is
		/// assigned.
		/// </summary>
		internal EModelPI_SinkHelper() {
			m_dwCookie = 0;
			m_DocumentOpenDelegate = null;
			m_DocumentSaveDelegate = null;
			m_RunBeginDelegate = null;
			m_RunBeginSimulationDelegate = null;
			m_RunBeginReplicationDelegate = null;
			m_RunEndReplicationDelegate = null;
			m_RunEndSimulationDelegate = null;
			m_RunEndDelegate = null;
			m_RunStepDelegate = null;
			m_RunPauseDelegate = null;
			m_RunResumeDelegate = null;
			m_RunFastForwardDelegate = null;
			m_RunRestartDelegate = null;
			m_RunBreakDelegate = null;
			m_OnKeystrokeDelegate = null;
			m_OnFileReadDelegate = null;
			m_OnFileWriteDelegate = null;
			m_OnFileCloseDelegate = null;
			m_OnClearStatisticsDelegate = null;
			m_UserContinuousEquationsDelegate = null;
			m_UserFunctionDelegate = null;
			m_UserRuleDelegate = null;
			m_RealTimeInitializeDelegate = null;
			m_RealTimeSendDelegate = null;
			m_RealTimeReceiveDelegate = null;
			m_RealTimeTerminateDelegate = null;
			m_SimanErrorDelegate = null;
			m_RealTimeInitializeMaxTimeAdvanceDelegate = null;
			m_RealTimeGetMaxTimeAdvanceDelegate = null;
			m_OnFileReadAsVariantDelegate = null;
			m_OnFileWriteAsVariantDelegate = null;
		}

		/// <summary>
		/// Events without parameters follow this pattern: the call is dropped when no handler is
		/// assigned, and any exception from the handler propagates to the caller.
		/// </summary>
		public void DocumentOpen() {
			if (m_DocumentOpenDelegate != null) m_DocumentOpenDelegate();
		}
		public void DocumentSave() {
			if (m_DocumentSaveDelegate != null) m_DocumentSaveDelegate();
		}
		public void RunBegin() {
			if (m_RunBeginDelegate != null) m_RunBeginDelegate();
		}
		public void RunBeginSimulation() {
			if (m_RunBeginSimulationDelegate != null) m_RunBeginSimulationDelegate();
		}
		public void RunBeginReplication() {
			if (m_RunBeginReplicationDelegate != null) m_RunBeginReplicationDelegate();
		}
		public void RunEndReplication() {
			if (m_RunEndReplicationDelegate != null) m_RunEndReplicationDelegate();
		}
		public void RunEndSimulation() {
			if (m_RunEndSimulationDelegate != null) m_RunEndSimulationDelegate();
		}
		public void RunEnd() {
			if (m_RunEndDelegate != null) m_RunEndDelegate();
		}
		public void RunStep() {
			if (m_RunStepDelegate != null) m_RunStepDelegate();
		}
		public void RunPause() {
			if (m_RunPauseDelegate != null) m_RunPauseDelegate();
		}
		public void RunResume() {
			if (m_RunResumeDelegate != null) m_RunResumeDelegate();
		}
		public void RunFastForward() {
			if (m_RunFastForwardDelegate != null) m_RunFastForwardDelegate();
		}
		public void RunRestart() {
			if (m_RunRestartDelegate != null) m_RunRestartDelegate();
		}
		public void RunBreak() {
			if (m_RunBreakDelegate != null) m_RunBreakDelegate();
		}
		public void OnKeystroke(int a) {
			if (m_OnKeystrokeDelegate != null) m_OnKeystrokeDelegate(a);
		}
		/// <summary>
		/// The interface passes d by ref but the handler takes it as out, so the handler never sees
		/// the incoming array and must assign one. With no handler, d returns unchanged.
		/// </summary>
		public void OnFileRead(int a, string b, int c, ref double[] d) {
			if (m_OnFileReadDelegate != null) m_OnFileReadDelegate(a, b, c, out d);
		}
		/// <summary>
		/// Unlike OnFileRead, d is passed on by ref, so the handler sees the caller's array and may
		/// modify or replace it.
		/// </summary>
		public void OnFileWrite(int a, string b, int c, ref double[] d) {
			if (m_OnFileWriteDelegate != null) m_OnFileWriteDelegate(a, b, c, ref d);
		}
		public void OnFileClose(int a, string b) {
			if (m_OnFileCloseDelegate != null) m_OnFileCloseDelegate(a, b);
		}
		public void OnClearStatistics() {
			if (m_OnClearStatisticsDelegate != null) m_OnClearStatisticsDelegate();
		}
		public void UserContinuousEquations() {
			if (m_UserContinuousEquationsDelegate != null) m_UserContinuousEquationsDelegate();
		}
		/// <summary>
		/// Example: with c = 5.0 and no handler, c stays 5.0; if the handler assigns 2.5, the
		/// caller gets 2.5. The incoming value never reaches the handler because of the out
		/// parameter.
		/// </summary>
		public void UserFunction(int a, int b, ref double c) {
			if (m_UserFunctionDelegate != null) m_UserFunctionDelegate(a, b, out c);
		}
		public void UserRule(int a, int b, ref double c) {
			if (m_UserRuleDelegate != null) m_UserRuleDelegate(a, b, out c);
		}
		public void RealTimeInitialize(string a, string b, ref int c) {
			if (m_RealTimeInitializeDelegate != null) m_RealTimeInitializeDelegate(a, b, out c);
		}
		public void RealTimeSend(string a, ref int b) {
			if (m_RealTimeSendDelegate != null) m_RealTimeSendDelegate(a, out b);
		}
		/// <summary>
		/// Both values come back only from the handler's out assignments. With no handler, the
		/// caller's string and integer are returned untouched.
		/// </summary>
		public void RealTimeReceive(ref string a, ref int b) {
			if (m_RealTimeReceiveDelegate != null) m_RealTimeReceiveDelegate(out a, out b);
		}
		public void RealTimeTerminate(ref int a) {
			if (m_RealTimeTerminateDelegate != null) m_RealTimeTerminateDelegate(out a);
		}
		/// <summary>
		/// Both integers pass by ref, so the handler can read the values it received and change
		/// them before they go back.
		/// </summary>
		public void SimanError(string a, ref int b, ref int c) {
			if (m_SimanErrorDelegate != null) m_SimanErrorDelegate(a, ref b, ref c);
		}
		public void RealTimeInitializeMaxTimeAdvance() {
			if (m_RealTimeInitializeMaxTimeAdvanceDelegate != null) m_RealTimeInitializeMaxTimeAdvanceDelegate();
		}
		/// <summary>
		/// The ref-to-out forwarding here works the same way as in RealTimeTerminate and
		/// RealTimeSend.
		/// </summary>
		public void RealTimeGetMaxTimeAdvance(ref int a) {
			if (m_RealTimeGetMaxTimeAdvanceDelegate != null) m_RealTimeGetMaxTimeAdvanceDelegate(out a);
		}
		/// <summary>
		/// This is the object[] form of OnFileRead: the handler must produce the array, and with no
		/// handler the caller's array comes back unchanged.
		/// </summary>
		public void OnFileReadAsVariant(int a, string b, int c, ref object[] d) {
			if (m_OnFileReadAsVariantDelegate != null) m_OnFileReadAsVariantDelegate(a, b, c, out d);
		}
		public void OnFileWriteAsVariant(int a, string b, int c, ref object[] d) {
			if (m_OnFileWriteAsVariantDelegate != null) m_OnFileWriteAsVariantDelegate(a, b, c, ref d);
		}
		/// <summary>
		/// Not set in this class outside the constructor; it holds whatever the creating code
		/// assigns.
		/// </summary>
		public int m_dwCookie;
	}
}
