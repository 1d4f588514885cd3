namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// Template flags.
	/// </summary>
	public class TemplateFlags
	{
		/// <summary>
		/// Defaults to false; TemplateDialog always passes a new instance with this default.
		/// </summary>
		internal bool propReservedForLaterVersion=false;

		/// <remarks>
		/// Internal constructor for use by internal SolvoTro .NET code only.
		/// </remarks>
		public TemplateFlags()
		{
		}

		/// <summary>
		/// Specifies the internal version of the XML template. This is used internally
		/// SolvoTro .NET and should not be used by clients. Clients can use
		/// these flags to indicate some option; however, the format is up to the
		/// client; this is exclusively for client use.
		/// </summary>
		public bool ReservedForLaterVersion
		{
			get { return propReservedForLaterVersion; }
			set { propReservedForLaterVersion = value; }
		}
	}
}
