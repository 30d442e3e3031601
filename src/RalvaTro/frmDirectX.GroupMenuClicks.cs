#pragma warning disable IDE0079
#pragma warning disable IDE1006
#pragma warning disable CS0108
#pragma warning disable IDE0051

using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.ComponentModel;
using System.Diagnostics;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using DravoNo;
using VTCore100;
using VTProcess100;

namespace RalvaTro
{
	public partial class frmDirectX : frmBase, frmDirectX._frmDirectX, IVTMDIMainUIPopup
	{
		/// <summary>
		/// Always returns true, so it can sit first in an exception filter. It records the
		/// exception in the Visual Basic Err object as a side effect without ever stopping the rest
		/// of the filter from running.
		/// </summary>
		private static bool SetPopupProjectError(Exception exception)
		{
			// Err().Number and Err().Description in the catch blocks read the state set here, so
			// this call has to run before they are read.
			ProjectData.SetProjectError(exception);
			// Because this is always true, the && always goes on to FilterNativeException, and
			// that call alone decides whether the catch body runs. When it returns false, Err is
			// left holding this exception, because ClearProjectError is never reached.
			return true;
		}

		/// <summary>
		/// Every handler in this file has the same shape: forward the command to
		/// modMain.goConverted and, if that throws, log with native details and then reset the Err
		/// state.
		/// </summary>
		private void mnuPopupFLAddAlert_Click(Object sender, EventArgs e)
		{
			// A ref argument must be definitely assigned before the call. The value stays empty in
			// the log text if the filter writes nothing to it.
			string nativeEx = string.Empty;
			// The catch filter runs before the stack unwinds, while modOTError.GetExceptionPointers
			// still describes the thrown exception. SetPopupProjectError comes first so Err is
			// filled before FilterNativeException runs. If FilterNativeException returns false,
			// the catch is skipped and the exception leaves this handler without being logged
			// here.
			try
			{
				// The true argument is passed as given; none of the other controller calls in this
				// file take a flag.
				modMain.goConverted.mnuPopupAddAlertClick(true);
			}
			catch (Exception ex) when (SetPopupProjectError(ex) && modOTError.FilterNativeException(modOTError.GetExceptionPointers(), ref nativeEx))
			{
				// This reads the Err values set in the filter. The log text is the managed stack
				// trace, a blank line, the native header, then whatever the filter wrote into
				// nativeEx.
				modOTError.LogError(ex, Information.Err().Number, Information.Err().Description, $"{ex.StackTrace}\r\n\r\nNATIVE EXCEPTION INFO/STACK:\r\n{nativeEx}", true);
				// Runs only after logging, so LogError still sees the Err values. Afterwards
				// Err().Number reads zero, and a later failure is not mixed up with this one.
				ProjectData.ClearProjectError();
			}
		}

		/// <summary>
		/// Same try, filter and log shape as mnuPopupFLAddAlert_Click; only the controller call
		/// differs.
		/// </summary>
		public void mnuPopupAddGroup_Click(System.Object eventSender, System.EventArgs eventArgs)
		{
			// A fresh local on each click means native details from an earlier failure can never
			// appear in this handler's log text.
			string nativeEx = string.Empty;
			// Only the controller call is inside the try. An exception thrown by LogError or
			// ClearProjectError in the catch body is not filtered and leaves the handler.
			try
			{
				// This handler is public, so code outside the form can call it directly, and such
				// a call still goes through the same filter and logging.
				modMain.goConverted.mnuPopupAddGroupClick();
			}
			catch (Exception ex) when (SetPopupProjectError(ex) && modOTError.FilterNativeException(modOTError.GetExceptionPointers(), ref nativeEx))
			{
				// In the interpolated string a null StackTrace becomes empty text. With no stack
				// trace and nothing written to nativeEx, the log text is two line breaks, the
				// header and one final line break.
				modOTError.LogError(ex, Information.Err().Number, Information.Err().Description, $"{ex.StackTrace}\r\n\r\nNATIVE EXCEPTION INFO/STACK:\r\n{nativeEx}", true);
				// Without this call Err would still hold the exception after the handler returns,
				// and any later code that reads Err().Number would see it.
				ProjectData.ClearProjectError();
			}
		}

		/// <summary>
		/// Public like mnuPopupAddGroup_Click, so it can be invoked from outside the form as well
		/// as by a click.
		/// </summary>
		public void mnuPopupAddOptionGroup_Click(System.Object eventSender, System.EventArgs eventArgs)
		{
			string nativeEx = string.Empty;
			try
			{
				// The controller method's name is spelled with a lowercase o. C# binds names
				// case-sensitively, so the call must keep that exact spelling.
				modMain.goConverted.mnuPopupAddoptionGroupClick();
			}
			catch (Exception ex) when (SetPopupProjectError(ex) && modOTError.FilterNativeException(modOTError.GetExceptionPointers(), ref nativeEx))
			{
				modOTError.LogError(ex, Information.Err().Number, Information.Err().Description, $"{ex.StackTrace}\r\n\r\nNATIVE EXCEPTION INFO/STACK:\r\n{nativeEx}", true);
				ProjectData.ClearProjectError();
			}
		}

		public void mnuPopupAddToWatchList_Click(System.Object eventSender, System.EventArgs eventArgs)
		{
			string nativeEx = string.Empty;
			try
			{
				// The controller is reached through the static member modMain.goConverted on every
				// click, so the call uses whatever object that member holds at that moment.
				modMain.goConverted.mnuPopupAddToWatchListClick();
			}
			catch (Exception ex) when (SetPopupProjectError(ex) && modOTError.FilterNativeException(modOTError.GetExceptionPointers(), ref nativeEx))
			{
				modOTError.LogError(ex, Information.Err().Number, Information.Err().Description, $"{ex.StackTrace}\r\n\r\nNATIVE EXCEPTION INFO/STACK:\r\n{nativeEx}", true);
				ProjectData.ClearProjectError();
			}
		}

		public void mnuPopupRenameGroup_Click(System.Object eventSender, System.EventArgs eventArgs)
		{
			string nativeEx = string.Empty;
			try
			{
				// If goConverted is null when this runs, the resulting NullReferenceException
				// passes through the same filter as a failure inside the controller.
				modMain.goConverted.mnuPopupRenameGroupClick();
			}
			catch (Exception ex) when (SetPopupProjectError(ex) && modOTError.FilterNativeException(modOTError.GetExceptionPointers(), ref nativeEx))
			{
				modOTError.LogError(ex, Information.Err().Number, Information.Err().Description, $"{ex.StackTrace}\r\n\r\nNATIVE EXCEPTION INFO/STACK:\r\n{nativeEx}", true);
				ProjectData.ClearProjectError();
			}
		}

		public void mnuPopupShowDataSource_Click(System.Object eventSender, System.EventArgs eventArgs)
		{
			string nativeEx = string.Empty;
			try
			{
				modMain.goConverted.mnuPopupShowDataSourceClick();
			}
			catch (Exception ex) when (SetPopupProjectError(ex) && modOTError.FilterNativeException(modOTError.GetExceptionPointers(), ref nativeEx))
			{
				modOTError.LogError(ex, Information.Err().Number, Information.Err().Description, $"{ex.StackTrace}\r\n\r\nNATIVE EXCEPTION INFO/STACK:\r\n{nativeEx}", true);
				ProjectData.ClearProjectError();
			}
		}

		/// <summary>
		/// The private handlers declare Object and EventArgs where the public ones write
		/// System.Object and System.EventArgs. With the using System directive these are the same
		/// types, so every handler fits the EventHandler delegate.
		/// </summary>
		private void mnuPopupViewOptionChain_Click(Object sender, EventArgs e)
		{
			string nativeEx = string.Empty;
			try
			{
				// Any value the controller call returns is discarded. The only outcomes of the
				// handler are the call itself and, on failure, the log entry.
				modMain.goConverted.mnuPopupViewOptionChainClick();
			}
			catch (Exception ex) when (SetPopupProjectError(ex) && modOTError.FilterNativeException(modOTError.GetExceptionPointers(), ref nativeEx))
			{
				modOTError.LogError(ex, Information.Err().Number, Information.Err().Description, $"{ex.StackTrace}\r\n\r\nNATIVE EXCEPTION INFO/STACK:\r\n{nativeEx}", true);
				ProjectData.ClearProjectError();
			}
		}

		private void mnuPopupTradeBasket_Click(Object sender, EventArgs e)
		{
			string nativeEx = string.Empty;
			try
			{
				modMain.goConverted.mnuPopupTradeBasketClick();
			}
			catch (Exception ex) when (SetPopupProjectError(ex) && modOTError.FilterNativeException(modOTError.GetExceptionPointers(), ref nativeEx))
			{
				modOTError.LogError(ex, Information.Err().Number, Information.Err().Description, $"{ex.StackTrace}\r\n\r\nNATIVE EXCEPTION INFO/STACK:\r\n{nativeEx}", true);
				ProjectData.ClearProjectError();
			}
		}

		/// <summary>
		/// The handler name and the controller method name differ here, so searching for one will
		/// not find the other. Keep the pair in step when renaming either.
		/// </summary>
		private void mnuPopupCloseBasket_Click(Object sender, EventArgs e)
		{
			string nativeEx = string.Empty;
			try
			{
				modMain.goConverted.mnuPopupCloseBasketPositionsClick();
			}
			catch (Exception ex) when (SetPopupProjectError(ex) && modOTError.FilterNativeException(modOTError.GetExceptionPointers(), ref nativeEx))
			{
				modOTError.LogError(ex, Information.Err().Number, Information.Err().Description, $"{ex.StackTrace}\r\n\r\nNATIVE EXCEPTION INFO/STACK:\r\n{nativeEx}", true);
				ProjectData.ClearProjectError();
			}
		}

		private void mnuPopupTradeThrottle_Click(Object sender, EventArgs e)
		{
			string nativeEx = string.Empty;
			try
			{
				modMain.goConverted.mnuPopupTradeThrottleClick();
			}
			catch (Exception ex) when (SetPopupProjectError(ex) && modOTError.FilterNativeException(modOTError.GetExceptionPointers(), ref nativeEx))
			{
				modOTError.LogError(ex, Information.Err().Number, Information.Err().Description, $"{ex.StackTrace}\r\n\r\nNATIVE EXCEPTION INFO/STACK:\r\n{nativeEx}", true);
				ProjectData.ClearProjectError();
			}
		}

		public void mnuPopupFindSymbol_Click(System.Object eventSender, System.EventArgs eventArgs)
		{
			string nativeEx = string.Empty;
			try
			{
				modMain.goConverted.mnuPopupFindSymbolClick();
			}
			catch (Exception ex) when (SetPopupProjectError(ex) && modOTError.FilterNativeException(modOTError.GetExceptionPointers(), ref nativeEx))
			{
				modOTError.LogError(ex, Information.Err().Number, Information.Err().Description, $"{ex.StackTrace}\r\n\r\nNATIVE EXCEPTION INFO/STACK:\r\n{nativeEx}", true);
				ProjectData.ClearProjectError();
			}
		}

		public void mnuRemoveGroupOrSymbol_Click(System.Object eventSender, System.EventArgs eventArgs)
		{
			string nativeEx = string.Empty;
			try
			{
				modMain.goConverted.mnuRemoveGroupOrSymbolClick();
			}
			catch (Exception ex) when (SetPopupProjectError(ex) && modOTError.FilterNativeException(modOTError.GetExceptionPointers(), ref nativeEx))
			{
				modOTError.LogError(ex, Information.Err().Number, Information.Err().Description, $"{ex.StackTrace}\r\n\r\nNATIVE EXCEPTION INFO/STACK:\r\n{nativeEx}", true);
				ProjectData.ClearProjectError();
			}
		}

		/// <summary>
		/// The handler name lacks the Popup part that the controller method has, so the two do not
		/// share a prefix when searched for.
		/// </summary>
		private void mnuAddCorrelatedGroup_Click(Object sender, EventArgs e)
		{
			string nativeEx = string.Empty;
			try
			{
				modMain.goConverted.mnuPopupAddCorrelatedGroupClick();
			}
			catch (Exception ex) when (SetPopupProjectError(ex) && modOTError.FilterNativeException(modOTError.GetExceptionPointers(), ref nativeEx))
			{
				modOTError.LogError(ex, Information.Err().Number, Information.Err().Description, $"{ex.StackTrace}\r\n\r\nNATIVE EXCEPTION INFO/STACK:\r\n{nativeEx}", true);
				ProjectData.ClearProjectError();
			}
		}

		/// <summary>
		/// These names also differ in Scans versus Scan, besides the missing Popup part.
		/// </summary>
		private void mnuAddMarketScansGroup_Click(Object sender, EventArgs e)
		{
			string nativeEx = string.Empty;
			try
			{
				modMain.goConverted.mnuPopupAddMarketScanGroupClick();
			}
			catch (Exception ex) when (SetPopupProjectError(ex) && modOTError.FilterNativeException(modOTError.GetExceptionPointers(), ref nativeEx))
			{
				modOTError.LogError(ex, Information.Err().Number, Information.Err().Description, $"{ex.StackTrace}\r\n\r\nNATIVE EXCEPTION INFO/STACK:\r\n{nativeEx}", true);
				ProjectData.ClearProjectError();
			}
		}

		/// <summary>
		/// This and the following chart book handlers each call their own controller method with no
		/// arguments and read neither sender nor event data.
		/// </summary>
		public void mnuPopupChartBookAdd_Click(System.Object eventSender, System.EventArgs eventArgs)
		{
			string nativeEx = string.Empty;
			try
			{
				modMain.goConverted.mnuPopupChartBookAddClick();
			}
			catch (Exception ex) when (SetPopupProjectError(ex) && modOTError.FilterNativeException(modOTError.GetExceptionPointers(), ref nativeEx))
			{
				modOTError.LogError(ex, Information.Err().Number, Information.Err().Description, $"{ex.StackTrace}\r\n\r\nNATIVE EXCEPTION INFO/STACK:\r\n{nativeEx}", true);
				ProjectData.ClearProjectError();
			}
		}

		public void mnuPopupChartBookDelete_Click(System.Object eventSender, System.EventArgs eventArgs)
		{
			string nativeEx = string.Empty;
			try
			{
				modMain.goConverted.mnuPopupChartBookDeleteClick();
			}
			catch (Exception ex) when (SetPopupProjectError(ex) && modOTError.FilterNativeException(modOTError.GetExceptionPointers(), ref nativeEx))
			{
				modOTError.LogError(ex, Information.Err().Number, Information.Err().Description, $"{ex.StackTrace}\r\n\r\nNATIVE EXCEPTION INFO/STACK:\r\n{nativeEx}", true);
				ProjectData.ClearProjectError();
			}
		}

		public void mnuPopupChartBookCopyLayout_Click(System.Object eventSender, System.EventArgs eventArgs)
		{
			string nativeEx = string.Empty;
			try
			{
				modMain.goConverted.mnuPopupChartBookCopyLayoutClick();
			}
			catch (Exception ex) when (SetPopupProjectError(ex) && modOTError.FilterNativeException(modOTError.GetExceptionPointers(), ref nativeEx))
			{
				modOTError.LogError(ex, Information.Err().Number, Information.Err().Description, $"{ex.StackTrace}\r\n\r\nNATIVE EXCEPTION INFO/STACK:\r\n{nativeEx}", true);
				ProjectData.ClearProjectError();
			}
		}

		public void mnuPopupChartBookRename_Click(System.Object eventSender, System.EventArgs eventArgs)
		{
			string nativeEx = string.Empty;
			try
			{
				modMain.goConverted.mnuPopupChartBookRenameClick();
			}
			catch (Exception ex) when (SetPopupProjectError(ex) && modOTError.FilterNativeException(modOTError.GetExceptionPointers(), ref nativeEx))
			{
				modOTError.LogError(ex, Information.Err().Number, Information.Err().Description, $"{ex.StackTrace}\r\n\r\nNATIVE EXCEPTION INFO/STACK:\r\n{nativeEx}", true);
				ProjectData.ClearProjectError();
			}
		}

		public void mnuPopupChartBookPrint_Click(System.Object eventSender, System.EventArgs eventArgs)
		{
			string nativeEx = string.Empty;
			try
			{
				modMain.goConverted.mnuPopupChartBookPrintClick();
			}
			catch (Exception ex) when (SetPopupProjectError(ex) && modOTError.FilterNativeException(modOTError.GetExceptionPointers(), ref nativeEx))
			{
				modOTError.LogError(ex, Information.Err().Number, Information.Err().Description, $"{ex.StackTrace}\r\n\r\nNATIVE EXCEPTION INFO/STACK:\r\n{nativeEx}", true);
				ProjectData.ClearProjectError();
			}
		}

		/// <summary>
		/// From here on, only the LTime and STime handlers read anything from sender. The others
		/// ignore both arguments, so they can be attached to any control's click event.
		/// </summary>
		private void mnuPopupColumnsRemove_Click(Object sender, EventArgs e)
		{
			string nativeEx = string.Empty;
			try
			{
				modMain.goConverted.mnuPopupColumnsRemoveClick();
			}
			catch (Exception ex) when (SetPopupProjectError(ex) && modOTError.FilterNativeException(modOTError.GetExceptionPointers(), ref nativeEx))
			{
				modOTError.LogError(ex, Information.Err().Number, Information.Err().Description, $"{ex.StackTrace}\r\n\r\nNATIVE EXCEPTION INFO/STACK:\r\n{nativeEx}", true);
				ProjectData.ClearProjectError();
			}
		}

		private void mnuPopupColumnsAbove_Click(Object sender, EventArgs e)
		{
			string nativeEx = string.Empty;
			try
			{
				// Above, Below and Body each have their own handler and their own controller
				// method, so each can be wired or changed without touching the others.
				modMain.goConverted.mnuPopupColumnsAboveClick();
			}
			catch (Exception ex) when (SetPopupProjectError(ex) && modOTError.FilterNativeException(modOTError.GetExceptionPointers(), ref nativeEx))
			{
				modOTError.LogError(ex, Information.Err().Number, Information.Err().Description, $"{ex.StackTrace}\r\n\r\nNATIVE EXCEPTION INFO/STACK:\r\n{nativeEx}", true);
				ProjectData.ClearProjectError();
			}
		}

		private void mnuPopupColumnsBelow_Click(Object sender, EventArgs e)
		{
			string nativeEx = string.Empty;
			try
			{
				modMain.goConverted.mnuPopupColumnsBelowClick();
			}
			catch (Exception ex) when (SetPopupProjectError(ex) && modOTError.FilterNativeException(modOTError.GetExceptionPointers(), ref nativeEx))
			{
				modOTError.LogError(ex, Information.Err().Number, Information.Err().Description, $"{ex.StackTrace}\r\n\r\nNATIVE EXCEPTION INFO/STACK:\r\n{nativeEx}", true);
				ProjectData.ClearProjectError();
			}
		}

		private void mnuPopupColumnsBody_Click(Object sender, EventArgs e)
		{
			string nativeEx = string.Empty;
			try
			{
				modMain.goConverted.mnuPopupColumnsBodyClick();
			}
			catch (Exception ex) when (SetPopupProjectError(ex) && modOTError.FilterNativeException(modOTError.GetExceptionPointers(), ref nativeEx))
			{
				modOTError.LogError(ex, Information.Err().Number, Information.Err().Description, $"{ex.StackTrace}\r\n\r\nNATIVE EXCEPTION INFO/STACK:\r\n{nativeEx}", true);
				ProjectData.ClearProjectError();
			}
		}

		private void mnuPopupColumnsLastPrice_Click(Object sender, EventArgs e)
		{
			string nativeEx = string.Empty;
			try
			{
				modMain.goConverted.mnuPopupColumnsLastPriceClick();
			}
			catch (Exception ex) when (SetPopupProjectError(ex) && modOTError.FilterNativeException(modOTError.GetExceptionPointers(), ref nativeEx))
			{
				modOTError.LogError(ex, Information.Err().Number, Information.Err().Description, $"{ex.StackTrace}\r\n\r\nNATIVE EXCEPTION INFO/STACK:\r\n{nativeEx}", true);
				ProjectData.ClearProjectError();
			}
		}

		private void mnuPopupColumnsLeadingComp_Click(Object sender, EventArgs e)
		{
			string nativeEx = string.Empty;
			try
			{
				// The handler says LeadingComp, but the controller method it calls is
				// mnuPopupColumnsCompClick, so the names do not match on that part.
				modMain.goConverted.mnuPopupColumnsCompClick();
			}
			catch (Exception ex) when (SetPopupProjectError(ex) && modOTError.FilterNativeException(modOTError.GetExceptionPointers(), ref nativeEx))
			{
				modOTError.LogError(ex, Information.Err().Number, Information.Err().Description, $"{ex.StackTrace}\r\n\r\nNATIVE EXCEPTION INFO/STACK:\r\n{nativeEx}", true);
				ProjectData.ClearProjectError();
			}
		}

		/// <summary>
		/// The menu item's caption is what the controller receives, so editing the caption in the
		/// designer changes the value passed on. The cast throws if this handler is attached to
		/// something that is not a ToolStripMenuItem, and a null sender fails when Text is read.
		/// Both exceptions go through the same filter and logging.
		/// </summary>
		private void mnuPopupColumnsLTime1_Click(Object sender, EventArgs e)
		{
			string nativeEx = string.Empty;
			try
			{
				// The cast and the Text read are evaluated as the argument before the controller
				// method is entered. If either throws, the controller is never called for this
				// click.
				modMain.goConverted.mnuPopupColumnsLTime1Click(((ToolStripMenuItem)sender).Text);
			}
			catch (Exception ex) when (SetPopupProjectError(ex) && modOTError.FilterNativeException(modOTError.GetExceptionPointers(), ref nativeEx))
			{
				modOTError.LogError(ex, Information.Err().Number, Information.Err().Description, $"{ex.StackTrace}\r\n\r\nNATIVE EXCEPTION INFO/STACK:\r\n{nativeEx}", true);
				ProjectData.ClearProjectError();
			}
		}

		/// <summary>
		/// Same caption-passing rule as mnuPopupColumnsLTime1_Click.
		/// </summary>
		private void mnuPopupColumnsLTime2_Click(Object sender, EventArgs e)
		{
			string nativeEx = string.Empty;
			try
			{
				// Each LTime handler calls the controller method with the same number. Nothing
				// here checks the caption against that number, so the two must be kept in
				// agreement by hand.
				modMain.goConverted.mnuPopupColumnsLTime2Click(((ToolStripMenuItem)sender).Text);
			}
			catch (Exception ex) when (SetPopupProjectError(ex) && modOTError.FilterNativeException(modOTError.GetExceptionPointers(), ref nativeEx))
			{
				modOTError.LogError(ex, Information.Err().Number, Information.Err().Description, $"{ex.StackTrace}\r\n\r\nNATIVE EXCEPTION INFO/STACK:\r\n{nativeEx}", true);
				ProjectData.ClearProjectError();
			}
		}

		private void mnuPopupColumnsLTime3_Click(Object sender, EventArgs e)
		{
			string nativeEx = string.Empty;
			try
			{
				modMain.goConverted.mnuPopupColumnsLTime3Click(((ToolStripMenuItem)sender).Text);
			}
			catch (Exception ex) when (SetPopupProjectError(ex) && modOTError.FilterNativeException(modOTError.GetExceptionPointers(), ref nativeEx))
			{
				modOTError.LogError(ex, Information.Err().Number, Information.Err().Description, $"{ex.StackTrace}\r\n\r\nNATIVE EXCEPTION INFO/STACK:\r\n{nativeEx}", true);
				ProjectData.ClearProjectError();
			}
		}

		private void mnuPopupColumnsLTime4_Click(Object sender, EventArgs e)
		{
			string nativeEx = string.Empty;
			try
			{
				// Whatever Text holds, including an empty caption, is passed on unchanged; no
				// check is made on it here.
				modMain.goConverted.mnuPopupColumnsLTime4Click(((ToolStripMenuItem)sender).Text);
			}
			catch (Exception ex) when (SetPopupProjectError(ex) && modOTError.FilterNativeException(modOTError.GetExceptionPointers(), ref nativeEx))
			{
				modOTError.LogError(ex, Information.Err().Number, Information.Err().Description, $"{ex.StackTrace}\r\n\r\nNATIVE EXCEPTION INFO/STACK:\r\n{nativeEx}", true);
				ProjectData.ClearProjectError();
			}
		}

		private void mnuPopupColumnsLTime5_Click(Object sender, EventArgs e)
		{
			string nativeEx = string.Empty;
			try
			{
				// The sender is read only inside the try, so a failed cast is handled by this
				// handler's filter rather than escaping before it.
				modMain.goConverted.mnuPopupColumnsLTime5Click(((ToolStripMenuItem)sender).Text);
			}
			catch (Exception ex) when (SetPopupProjectError(ex) && modOTError.FilterNativeException(modOTError.GetExceptionPointers(), ref nativeEx))
			{
				modOTError.LogError(ex, Information.Err().Number, Information.Err().Description, $"{ex.StackTrace}\r\n\r\nNATIVE EXCEPTION INFO/STACK:\r\n{nativeEx}", true);
				ProjectData.ClearProjectError();
			}
		}

		private void mnuPopupColumnsLTime6_Click(Object sender, EventArgs e)
		{
			string nativeEx = string.Empty;
			try
			{
				modMain.goConverted.mnuPopupColumnsLTime6Click(((ToolStripMenuItem)sender).Text);
			}
			catch (Exception ex) when (SetPopupProjectError(ex) && modOTError.FilterNativeException(modOTError.GetExceptionPointers(), ref nativeEx))
			{
				modOTError.LogError(ex, Information.Err().Number, Information.Err().Description, $"{ex.StackTrace}\r\n\r\nNATIVE EXCEPTION INFO/STACK:\r\n{nativeEx}", true);
				ProjectData.ClearProjectError();
			}
		}

		private void mnuPopupColumnsLTime7_Click(Object sender, EventArgs e)
		{
			string nativeEx = string.Empty;
			try
			{
				// This is the last numbered LTime handler; the STime handlers below follow the
				// same numbering and the same argument rule.
				modMain.goConverted.mnuPopupColumnsLTime7Click(((ToolStripMenuItem)sender).Text);
			}
			catch (Exception ex) when (SetPopupProjectError(ex) && modOTError.FilterNativeException(modOTError.GetExceptionPointers(), ref nativeEx))
			{
				modOTError.LogError(ex, Information.Err().Number, Information.Err().Description, $"{ex.StackTrace}\r\n\r\nNATIVE EXCEPTION INFO/STACK:\r\n{nativeEx}", true);
				ProjectData.ClearProjectError();
			}
		}

		/// <summary>
		/// The STime handlers pass the sender's caption the same way as the LTime handlers, so the
		/// same cast and caption rules apply.
		/// </summary>
		private void mnuPopupColumnsSTime1_Click(Object sender, EventArgs e)
		{
			string nativeEx = string.Empty;
			try
			{
				// An STime handler attached to a control that is not a ToolStripMenuItem fails on
				// every click, and each failure is logged only when FilterNativeException accepts
				// it.
				modMain.goConverted.mnuPopupColumnsSTime1Click(((ToolStripMenuItem)sender).Text);
			}
			catch (Exception ex) when (SetPopupProjectError(ex) && modOTError.FilterNativeException(modOTError.GetExceptionPointers(), ref nativeEx))
			{
				modOTError.LogError(ex, Information.Err().Number, Information.Err().Description, $"{ex.StackTrace}\r\n\r\nNATIVE EXCEPTION INFO/STACK:\r\n{nativeEx}", true);
				// Clearing here keeps a failure from one STime item from still showing in Err when
				// another item is clicked later.
				ProjectData.ClearProjectError();
			}
		}

		private void mnuPopupColumnsSTime2_Click(Object sender, EventArgs e)
		{
			string nativeEx = string.Empty;
			try
			{
				// A handler added after this one should keep the same order: Err set first in the
				// filter, then native capture, then logging, then clearing.
				modMain.goConverted.mnuPopupColumnsSTime2Click(((ToolStripMenuItem)sender).Text);
			}
			catch (Exception ex) when (SetPopupProjectError(ex) && modOTError.FilterNativeException(modOTError.GetExceptionPointers(), ref nativeEx))
			{
				modOTError.LogError(ex, Information.Err().Number, Information.Err().Description, $"{ex.StackTrace}\r\n\r\nNATIVE EXCEPTION INFO/STACK:\r\n{nativeEx}", true);
				ProjectData.ClearProjectError();
			}
		}
	}
}
