namespace TorvaZa.SolviTo.FTAManager.View
{
   using System;
   using System.Collections.Generic;
   using System.Collections.Specialized;
   using System.Windows.Forms;
   using FTACore;

   class ActivationPrinter
   {
      private KeyValuePrinter keyValuePrinter;

      public ActivationPrinter( string documentName, RichTextBoxPrintCtrl richTextCompletion )
      {
         this.keyValuePrinter = new KeyValuePrinter( documentName, richTextCompletion );
      }

      public void Print( ActRequestList activationList, string activationFolder )
      {
         //
         // Print Product Request List Contains:
         // ===================================
         // Product                       Serial#    Product Key  Host ID          Type
         // SolviTo Activation Server 1234       ftas2007rsl  0011d84f1507   server
         // SolviTo Linx OPC Server   456789     rslinx2007   11d84f901b4a   workstation
         // SolviTo Linx OPC Server   987654     rslinx2006a  0011d84f901b   enterprise
         string intro = String.Format( Strings.GetActPrintIntro, activationFolder );

         // One dictionary per request, in list order; an empty list still prints the intro.
         List<OrderedDictionary> pairsList = new List<OrderedDictionary>( activationList.Count );
         foreach( ActRequest req in activationList )
         {
            // Capacity 6 covers the four fixed columns plus optional Type and Number Requested.
            // OrderedDictionary keeps insertion order, which sets the column order.
            OrderedDictionary pairs = new OrderedDictionary( 6 );
            pairs[Strings.GetActPrintProduct] = req.productDesc;
            pairs[Strings.GetActPrintSerial] = req.serial;
            pairs[Strings.GetActPrintProductKey] = req.productKey;
            pairs[Strings.GetActPrintHostID] = req.hostid;

            // Type is shown only when known, so rows for unknown licences carry no Type column
            // entry and have fewer pairs than others.
            if( eLicenseType.unknown != req.type )
            {
               pairs[Strings.GetActPrintType] = req.TypeAsLocalizedString;
            }

            // Add network number if requested.
            if( eLicenseType.network == req.type )
            {
               // Only network licences carry a requested count; other types omit the column
               // entirely rather than printing zero.
               pairs[Strings.GetActPrintNumberRequested] = req.numberRequest.ToString();
            }

            pairsList.Add( pairs );
         }

         //
         // Print table.
         //
         this.keyValuePrinter.Print( pairsList, intro );
      }
   }
}
