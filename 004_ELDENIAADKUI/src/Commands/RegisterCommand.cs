/*
 * Implements the "register" command. The constructor reads five named switches from the arguments
 * and adds them to Params. Execute chooses a registry format: "xml" wins over "erc", and when
 * neither is given RegistryFile.DefaultFormat is used. It then hands the all, test and log flags
 * to RegistrationHelper.RegisterApplication and ends by throwing StopManagerExecutionException.
 */
using ELDENIA.ADK.UI.Registration;
using Registrar.Common;

namespace ELDENIA.ADK.UI.Commands
{
	/// <summary>
	/// Command which registers the application.
	/// </summary>
	public class RegisterCommand : CommandAction
	{      
		protected CommandParameter m_xml;
		protected CommandParameter m_all;
		protected CommandParameter m_log;
		protected CommandParameter m_erc;
		protected CommandParameter m_test;

		public RegisterCommand(string[] args) : base(args)
		{
			// Parameters:
			m_xml = new CommandParameter("xml", args);
			m_erc = new CommandParameter("erc", args);
			m_all = new CommandParameter("all", args);
			m_log = new CommandParameter("log", args);
			m_test = new CommandParameter("test", args);

			Params.AddRange(new CommandParameter[]{m_xml,m_all,m_log,m_erc,m_test});
		}

		public override string CommandName
		{
            get { return "register"; }
		}

        public override string CommandDescription
        {
            get { return "/" + CommandName + " [xml|erc|log|all|test] - Application is registered. \"xml\" parameter - registered to xml file. \"erc\" parameter - registered to erc file (default). \"log\" parameter - log to file. \"all\" parameter is used for developer purposes. \"test\" parameter is used for testing purposes."; }
        }

        #region Source analysis suppresions
        [System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1062:ValidateArgumentsOfPublicMethods", MessageId = "0",
            Justification = "")]
        #endregion
        public override void Execute()
		{            
            // This starting value is overwritten on every branch below, so it only serves as an
            // initializer.
            RegistryFormat registryFormat = RegistryFormat.Encrypted;
            RegistrationHelper winRegistration = new RegistrationHelper();
		
            // The checks run in order, so when both xml and erc are given the XML format is used.
            if (m_xml.IsSpecified)
            {
                registryFormat = RegistryFormat.XML;
            }
            else if (m_erc.IsSpecified)
            {
                registryFormat = RegistryFormat.Encrypted;
            }
            else
            {
                // With no format switch, the format comes from RegistryFile.DefaultFormat rather
                // than from this class.
                registryFormat = RegistryFile.DefaultFormat;
            }

            winRegistration.RegisterApplication(registryFormat,
                                    m_all.IsSpecified, m_test.IsSpecified, m_log.IsSpecified);                

			// This is thrown after every registration, including a successful one, so the caller's
			// execution always ends in this exception.
			throw new StopManagerExecutionException();
		}
	}
}
