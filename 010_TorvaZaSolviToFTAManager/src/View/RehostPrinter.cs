/*
 * Turns a rehost list into key/value entries, one per rehost, and passes them with an instruction
 * message to a key/value printer.
 */
using System.Collections.Generic;
using System.Collections.Specialized;
using TorvaZa.SolviTo.FTACore;

namespace TorvaZa.SolviTo.FTAManager.View
{
	internal class RehostPrinter
	{	private KeyValuePrinter keyValuePrinter;

		public RehostPrinter(string documentName, RichTextBoxPrintCtrl richTextCompletion)
		{   this.keyValuePrinter = new KeyValuePrinter(documentName, richTextCompletion);
		}

		public void Print(RehostList rehostList)
		{
			// Fills the instruction template with the support phone number from the shared app
			// preferences.
			string message = string.Format(Strings.PrintedRehostInstructions, Singleton<AppPreference>.SharedInstance.SupportPhoneNumber);
			List<OrderedDictionary> content = new List<OrderedDictionary>(rehostList.Count);
			foreach (RehostInfo rehost in rehostList)
			{
				// OrderedDictionary keeps insertion order, so each entry prints as product, serial
				// number, then rehost code.
				OrderedDictionary rehostContent = new OrderedDictionary(6);
				rehostContent[Strings.RehostPrintProduct] = rehost.ProductName;
				rehostContent[Strings.RehostPrintSerialNumber] = rehost.SerialNumber;
				rehostContent[Strings.RehostPrintRehostCode] = rehost.RehostCode;

				content.Add(rehostContent);
			}

			this.keyValuePrinter.Print(content, message);
		}

	}
}
