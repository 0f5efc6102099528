/*
 * Receives the host application's application-level events through IWordApplicationEvents4 and
 * forwards each one to the matching Do method of the WordApplicationEvents base class. Most
 * handlers that receive COM objects wrap the forward in try/finally and pass those objects to
 * Globals.ReleaseComObject afterwards, so the release happens even when the base method throws.
 * By-ref arguments such as cancel and handled are passed on by reference, so changes made in the
 * base method reach the event source.
 */
using System;
using System.Runtime.InteropServices;

namespace ObroVik.WD
{
	#region Word.ApplicationEvents4_Event

	/// <summary>
	/// ClassInterfaceType.None stops COM from generating a class interface, so COM clients reach
	/// this object only through the interfaces it implements.
	/// </summary>
	[System.Runtime.InteropServices.ClassInterfaceAttribute(System.Runtime.InteropServices.ClassInterfaceType.None)]
	internal sealed class WordApplicationEvents2003 : WordApplicationEvents, IWordApplicationEvents4
	{
		
		/// <summary>
		/// Both arguments go straight to the base constructor; this class adds no state of its own.
		/// </summary>
		public WordApplicationEvents2003(OBDELIXWordTaskPanesManager eventsHandler, object WordApplication)
			: base(eventsHandler, WordApplication)
		{
		}

		#region IDisposable Members

		public override void Dispose()
		{
			base.Dispose();
		}

		#endregion

		#region IWordApplicationEvents4 Members

		/// <summary>
		/// Startup, Quit and DocumentChange carry no COM arguments, so they forward without a
		/// release step.
		/// </summary>
		void IWordApplicationEvents4.Startup()
		{
			DoStartup();
		}

		void IWordApplicationEvents4.Quit()
		{
			DoQuit();
		}

		void IWordApplicationEvents4.DocumentChange()
		{
			DoDocumentChange();
		}

		void IWordApplicationEvents4.DocumentOpen(object doc)
		{
			// The finally block releases doc after the base handler returns or throws. The base
			// handler therefore cannot rely on doc remaining usable after it returns.
			try
			{
				DoDocumentOpen(doc);
			}
			finally
			{
				Globals.ReleaseComObject(doc);
			}
		}

		void IWordApplicationEvents4.DocumentBeforeClose(object doc, ref bool cancel)
		{
			try
			{
				DoDocumentBeforeClose(doc, ref cancel);
			}
			finally
			{
				Globals.ReleaseComObject(doc);
			}
		}

		void IWordApplicationEvents4.DocumentBeforePrint(object doc, ref bool cancel)
		{
			try
			{
				DoDocumentBeforePrint(doc, ref cancel);
			}
			finally
			{
				Globals.ReleaseComObject(doc);
			}
		}

		void IWordApplicationEvents4.DocumentBeforeSave(object doc, ref bool saveAsUI, ref bool cancel)
		{
			try
			{
				DoDocumentBeforeSave(doc, ref saveAsUI, ref cancel);
			}
			finally
			{
				Globals.ReleaseComObject(doc);
			}
		}

		void IWordApplicationEvents4.NewDocument(object doc)
		{
			try
			{
				DoNewDocument(doc);
			}
			finally
			{
				Globals.ReleaseComObject(doc);
			}
		}

		void IWordApplicationEvents4.WindowActivate(object doc, object wn)
		{
			try
			{
				DoWindowActivate(doc, wn);
			}
			finally
			{
				// Both the document and the window are released, doc first.
				Globals.ReleaseComObject(doc);
				Globals.ReleaseComObject(wn);
			}
		}

		void IWordApplicationEvents4.WindowDeactivate(object doc, object wn)
		{
			try
			{
				DoWindowDeactivate(doc, wn);
			}
			finally
			{
				Globals.ReleaseComObject(doc);
				Globals.ReleaseComObject(wn);
			}
		}

		void IWordApplicationEvents4.WindowSelectionChange(object sel)
		{
			try
			{
				DoWindowSelectionChange(sel);
			}
			finally
			{
				Globals.ReleaseComObject(sel);
			}
		}

		void IWordApplicationEvents4.WindowBeforeRightClick(object sel, ref bool cancel)
		{
			try
			{
				DoWindowBeforeRightClick(sel, ref cancel);
			}
			finally
			{
				Globals.ReleaseComObject(sel);
			}
		}

		void IWordApplicationEvents4.WindowBeforeDoubleClick(object sel, ref bool cancel)
		{
			try
			{
				DoWindowBeforeDoubleClick(sel, ref cancel);
			}
			finally
			{
				Globals.ReleaseComObject(sel);
			}
		}

		void IWordApplicationEvents4.EPostagePropertyDialog(object document)
		{
			try
			{
				DoEPostagePropertyDialog(document);
			}
			finally
			{
				Globals.ReleaseComObject(document);
			}
		}

		void IWordApplicationEvents4.EPostageInsert(object document)
		{
			try
			{
				DoEPostageInsert(document);
			}
			finally
			{
				Globals.ReleaseComObject(document);
			}
		}

		void IWordApplicationEvents4.MailMergeAfterMerge(object document, object documentResult)
		{
			try
			{
				DoMailMergeAfterMerge(document, documentResult);
			}
			finally
			{
				// Only document is released here; documentResult is passed to the base handler and
				// not released in this method.
				Globals.ReleaseComObject(document);
			}
		}

		void IWordApplicationEvents4.MailMergeAfterRecordMerge(object document)
		{
			try
			{
				DoMailMergeAfterRecordMerge(document);
			}
			finally
			{
				Globals.ReleaseComObject(document);
			}
		}

		/// <summary>
		/// startRecord and endRecord are passed by value. cancel is passed by ref, so setting it in
		/// the base method reaches the event source.
		/// </summary>
		void IWordApplicationEvents4.MailMergeBeforeMerge(object document, long startRecord, long endRecord, ref bool cancel)
		{
			try
			{
				DoMailMergeBeforeMerge(document, startRecord, endRecord, ref cancel);
			}
			finally
			{
				Globals.ReleaseComObject(document);
			}
		}

		void IWordApplicationEvents4.MailMergeBeforeRecordMerge(object document, ref bool cancel)
		{
			try
			{
				DoMailMergeBeforeRecordMerge(document, ref cancel);
			}
			finally
			{
				Globals.ReleaseComObject(document);
			}
		}

		void IWordApplicationEvents4.MailMergeDataSourceLoad(object document)
		{
			try
			{
				DoMailMergeDataSourceLoad(document);
			}
			finally
			{
				Globals.ReleaseComObject(document);
			}
		}

		void IWordApplicationEvents4.MailMergeDataSourceValidate(object document, ref bool handled)
		{
			try
			{
				DoMailMergeDataSourceValidate(document, ref handled);
			}
			finally
			{
				Globals.ReleaseComObject(document);
			}
		}

		void IWordApplicationEvents4.MailMergeWizardSendToCustom(object document)
		{
			try
			{
				DoMailMergeWizardSendToCustom(document);
			}
			finally
			{
				Globals.ReleaseComObject(document);
			}
		}

		/// <summary>
		/// fromState, toState and handled are all passed by ref, so the base method can change any
		/// of them.
		/// </summary>
		void IWordApplicationEvents4.MailMergeWizardStateChange(object document, ref int fromState, ref int toState, ref bool handled)
		{
			try
			{
				DoMailMergeWizardStateChange(document, ref fromState, ref toState, ref handled);
			}
			finally
			{
				Globals.ReleaseComObject(document);
			}
		}

		void IWordApplicationEvents4.WindowSize(object document, object window)
		{
			try
			{
				DoWindowSize(document, window);
			}
			finally
			{
				Globals.ReleaseComObject(document);
				Globals.ReleaseComObject(window);
			}
		}

		/// <summary>
		/// The three objects are released in order: selection, oldXMLNode, newXMLNode. If one
		/// release throws, the later ones in the same finally block are skipped.
		/// </summary>
		void IWordApplicationEvents4.XMLSelectionChange(object selection, object oldXMLNode, object newXMLNode, ref long reason)
		{
			try
			{
				DoXMLSelectionChange(selection, oldXMLNode, newXMLNode, ref reason);
			}
			finally
			{
				Globals.ReleaseComObject(selection);
				Globals.ReleaseComObject(oldXMLNode);
				Globals.ReleaseComObject(newXMLNode);
			}
		}

		void IWordApplicationEvents4.XMLValidationError(object xmlNode)
		{
			try
			{
				DoXMLValidationError(xmlNode);
			}
			finally
			{
				Globals.ReleaseComObject(xmlNode);
			}
		}

		void IWordApplicationEvents4.DocumentSync(object document, OBDELIXSyncEventType syncEventType)
		{
			try
			{
				DoDocumentSync(document, syncEventType);
			}
			finally
			{
				Globals.ReleaseComObject(document);
			}
		}

		/// <summary>
		/// document is the only COM object here. The positions, sizes, printer strings and fPrint
		/// are forwarded unchanged, and fCancel by ref.
		/// </summary>
		void IWordApplicationEvents4.EPostageInsertEx(
									object document, int cpDeliveryAddrStart, int cpDeliveryAddrEnd, 
									int cpReturnAddrStart, int cpReturnAddrEnd, 
									int xaWidth, int yaHeight,
									string bstrPrinterName, string bstrPaperFeed, 
									bool fPrint, ref bool fCancel)
		{
			try
			{
				DoEPostageInsertEx(document, cpDeliveryAddrStart, cpDeliveryAddrEnd, cpReturnAddrStart, cpReturnAddrEnd,
									xaWidth, yaHeight, bstrPrinterName, bstrPaperFeed, fPrint, ref fCancel);
			}
			finally
			{
				Globals.ReleaseComObject(document);
			}
		}

		void IWordApplicationEvents4.MailMergeDataSourceValidate2(object doc, ref bool handled)
		{
			try
			{
				DoMailMergeDataSourceValidate2(doc, ref handled);
			}
			finally
			{
				Globals.ReleaseComObject(doc);
			}
		}

		#endregion

	}
	#endregion
}
