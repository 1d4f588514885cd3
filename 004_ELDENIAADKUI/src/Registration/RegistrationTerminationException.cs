/*
 * Exception carrying a fixed message about terminated registration, with its Source set to the
 * full type name of the registration helper.
 */
using System;

namespace ELDENIA.ADK.UI.Registration
{
	internal class RegistrationTerminationException : Exception
	{
		public RegistrationTerminationException()
		{
			this.Source = typeof(RegistrationHelper).FullName;
		}

		public override string Message
		{
			get
			{
				return "Registration of Arena components was terminated.";
			}
		}
		public override string Source
		{
			get
			{
				return base.Source;
			}
			set
			{
				base.Source = value;
			}
		}
	}
}
