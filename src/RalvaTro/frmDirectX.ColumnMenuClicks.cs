/*
 * Event handlers for the column popup menu, each forwarding one menu item's click to a matching
 * method on modMain.goConverted. The five STime handlers pass the clicked item's caption, and all
 * the rest call a method with no arguments. Every call runs in a try whose exception filter first
 * records the exception in the Visual Basic Err object, then asks modOTError.FilterNativeException
 * whether to handle it and collect native details. A handled exception is logged with the managed
 * stack and the native text, and Err is cleared. An exception the filter declines is not caught
 * here and continues to the caller.
 */
using System;
using System.Runtime.InteropServices;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System.Windows.Forms;
using DravoNo;
// End of VB project level imports

namespace RalvaTro
{
	public partial class frmDirectX : frmBase, frmDirectX._frmDirectX, IVTMDIMainUIPopup
	{
		/// <summary>
		/// The exception filter runs before the stack unwinds. That is why
		/// modOTError.GetExceptionPointers still returns the faulting context here. Inside a catch
		/// body it would no longer return it, so the native details would be lost. Every handler in
		/// this file uses the same shape, so a change to this pattern should be made to all of them
		/// together.
		/// </summary>
		private void mnuPopupColumnsSTime3_Click(object sender, EventArgs e)
		{
			// An exception filter may hold only an expression, so this local function wraps the
			// void ProjectData.SetProjectError call in a bool that is always true, which lets it
			// run inside the when clause ahead of the native check.
			bool SetProjectError(Exception exception)
			{
				// Fills the Visual Basic Err object from the exception; the catch body later reads
				// Err().Number and Err().Description, so this has to happen before them.
				ProjectData.SetProjectError(exception);
				// Returning true keeps the && chain going, so FilterNativeException alone decides
				// whether the catch body runs.
				return true;
			}
			// A ref argument must be definitely assigned, so the variable is initialised before
			// the filter hands it to FilterNativeException to fill.
			string nativeInfo = "";
			try
			{
				// The sender is cast to ToolStripMenuItem and its Text is passed on; a sender of
				// another type throws InvalidCastException, and a null sender makes .Text throw
				// NullReferenceException, both inside the try and so filtered like any failure of
				// the call itself.
				modMain.goConverted.mnuPopupColumnsSTime3Click(((ToolStripMenuItem)sender).Text);
			}
			catch (Exception ex) when (SetProjectError(ex) && modOTError.FilterNativeException(modOTError.GetExceptionPointers(), ref nativeInfo))
			{
				// This runs only when FilterNativeException returned true; the logged trace is the
				// managed stack, a separator and the native text the filter wrote, and a null
				// StackTrace concatenates as an empty string.
				modOTError.LogError(ex, Information.Err().Number, Information.Err().Description, ex.StackTrace + "\r\n\r\nNATIVE EXCEPTION INFO/STACK:\r\n" + nativeInfo, true);
				// Resets Err after logging so later code that reads Err does not see this already
				// handled exception.
				ProjectData.ClearProjectError();
			}
		}

		/// <summary>
		/// Same shape as the STime3 handler but forwards to mnuPopupColumnsSTime4Click; like every
		/// STime handler it sends the item's caption, so changing that item's Text changes the
		/// string the callee receives.
		/// </summary>
		private void mnuPopupColumnsSTime4_Click(object sender, EventArgs e)
		{
			bool SetProjectError(Exception exception)
			{
				ProjectData.SetProjectError(exception);
				return true;
			}
			string nativeInfo = "";
			try
			{
				// If modMain.goConverted is null, this member call throws NullReferenceException
				// inside the try and goes through the same filter as any other exception.
				modMain.goConverted.mnuPopupColumnsSTime4Click(((ToolStripMenuItem)sender).Text);
			}
			catch (Exception ex) when (SetProjectError(ex) && modOTError.FilterNativeException(modOTError.GetExceptionPointers(), ref nativeInfo))
			{
				modOTError.LogError(ex, Information.Err().Number, Information.Err().Description, ex.StackTrace + "\r\n\r\nNATIVE EXCEPTION INFO/STACK:\r\n" + nativeInfo, true);
				ProjectData.ClearProjectError();
			}
		}

		/// <summary>
		/// Forwards the sender's caption to mnuPopupColumnsSTime5Click under the same filter.
		/// </summary>
		private void mnuPopupColumnsSTime5_Click(object sender, EventArgs e)
		{
			bool SetProjectError(Exception exception)
			{
				ProjectData.SetProjectError(exception);
				return true;
			}
			// Each handler declares its own nativeInfo, so native details from one failed click
			// never leak into the log entry of another.
			string nativeInfo = "";
			try
			{
				modMain.goConverted.mnuPopupColumnsSTime5Click(((ToolStripMenuItem)sender).Text);
			}
			catch (Exception ex) when (SetProjectError(ex) && modOTError.FilterNativeException(modOTError.GetExceptionPointers(), ref nativeInfo))
			{
				modOTError.LogError(ex, Information.Err().Number, Information.Err().Description, ex.StackTrace + "\r\n\r\nNATIVE EXCEPTION INFO/STACK:\r\n" + nativeInfo, true);
				ProjectData.ClearProjectError();
			}
		}

		/// <summary>
		/// Forwards the sender's caption to mnuPopupColumnsSTime6Click.
		/// </summary>
		private void mnuPopupColumnsSTime6_Click(object sender, EventArgs e)
		{
			bool SetProjectError(Exception exception)
			{
				ProjectData.SetProjectError(exception);
				return true;
			}
			string nativeInfo = "";
			try
			{
				modMain.goConverted.mnuPopupColumnsSTime6Click(((ToolStripMenuItem)sender).Text);
			}
			catch (Exception ex) when (SetProjectError(ex) && modOTError.FilterNativeException(modOTError.GetExceptionPointers(), ref nativeInfo))
			{
				modOTError.LogError(ex, Information.Err().Number, Information.Err().Description, ex.StackTrace + "\r\n\r\nNATIVE EXCEPTION INFO/STACK:\r\n" + nativeInfo, true);
				ProjectData.ClearProjectError();
			}
		}

		/// <summary>
		/// Last STime handler, forwarding to mnuPopupColumnsSTime7Click; the five STime handlers
		/// are the only ones here that read the sender at all.
		/// </summary>
		private void mnuPopupColumnsSTime7_Click(object sender, EventArgs e)
		{
			bool SetProjectError(Exception exception)
			{
				ProjectData.SetProjectError(exception);
				return true;
			}
			string nativeInfo = "";
			try
			{
				modMain.goConverted.mnuPopupColumnsSTime7Click(((ToolStripMenuItem)sender).Text);
			}
			catch (Exception ex) when (SetProjectError(ex) && modOTError.FilterNativeException(modOTError.GetExceptionPointers(), ref nativeInfo))
			{
				modOTError.LogError(ex, Information.Err().Number, Information.Err().Description, ex.StackTrace + "\r\n\r\nNATIVE EXCEPTION INFO/STACK:\r\n" + nativeInfo, true);
				ProjectData.ClearProjectError();
			}
		}

		/// <summary>
		/// From here on the handlers ignore sender, so they do no cast and work whichever control
		/// raises the event; this one calls mnuPopupColumnsPatternClick.
		/// </summary>
		private void mnuPopupColumnsPattern_Click(object sender, EventArgs e)
		{
			bool SetProjectError(Exception exception)
			{
				ProjectData.SetProjectError(exception);
				return true;
			}
			string nativeInfo = "";
			try
			{
				modMain.goConverted.mnuPopupColumnsPatternClick();
			}
			catch (Exception ex) when (SetProjectError(ex) && modOTError.FilterNativeException(modOTError.GetExceptionPointers(), ref nativeInfo))
			{
				modOTError.LogError(ex, Information.Err().Number, Information.Err().Description, ex.StackTrace + "\r\n\r\nNATIVE EXCEPTION INFO/STACK:\r\n" + nativeInfo, true);
				ProjectData.ClearProjectError();
			}
		}

		/// <summary>
		/// Calls mnuPopupColumnsPatternNameClick; a logged error carries the Err number and
		/// description set by the filter for this exception.
		/// </summary>
		private void mnuPopupColumnsPatternName_Click(object sender, EventArgs e)
		{
			bool SetProjectError(Exception exception)
			{
				ProjectData.SetProjectError(exception);
				return true;
			}
			string nativeInfo = "";
			try
			{
				modMain.goConverted.mnuPopupColumnsPatternNameClick();
			}
			catch (Exception ex) when (SetProjectError(ex) && modOTError.FilterNativeException(modOTError.GetExceptionPointers(), ref nativeInfo))
			{
				modOTError.LogError(ex, Information.Err().Number, Information.Err().Description, ex.StackTrace + "\r\n\r\nNATIVE EXCEPTION INFO/STACK:\r\n" + nativeInfo, true);
				ProjectData.ClearProjectError();
			}
		}

		/// <summary>
		/// Calls mnuPopupColumnsRoofClick; if the native filter declines an exception, the catch
		/// body is skipped and the exception leaves this handler with Err still set.
		/// </summary>
		private void mnuPopupColumnsRoof_Click(object sender, EventArgs e)
		{
			bool SetProjectError(Exception exception)
			{
				ProjectData.SetProjectError(exception);
				return true;
			}
			string nativeInfo = "";
			try
			{
				modMain.goConverted.mnuPopupColumnsRoofClick();
			}
			catch (Exception ex) when (SetProjectError(ex) && modOTError.FilterNativeException(modOTError.GetExceptionPointers(), ref nativeInfo))
			{
				modOTError.LogError(ex, Information.Err().Number, Information.Err().Description, ex.StackTrace + "\r\n\r\nNATIVE EXCEPTION INFO/STACK:\r\n" + nativeInfo, true);
				ProjectData.ClearProjectError();
			}
		}

		/// <summary>
		/// Calls mnuPopupColumnsSetupClick; the handler returns nothing and stores nothing, so its
		/// only effects are the call and, on a handled failure, the log entry and the cleared Err.
		/// </summary>
		private void mnuPopupColumnsSetup_Click(object sender, EventArgs e)
		{
			bool SetProjectError(Exception exception)
			{
				ProjectData.SetProjectError(exception);
				return true;
			}
			string nativeInfo = "";
			try
			{
				modMain.goConverted.mnuPopupColumnsSetupClick();
			}
			catch (Exception ex) when (SetProjectError(ex) && modOTError.FilterNativeException(modOTError.GetExceptionPointers(), ref nativeInfo))
			{
				modOTError.LogError(ex, Information.Err().Number, Information.Err().Description, ex.StackTrace + "\r\n\r\nNATIVE EXCEPTION INFO/STACK:\r\n" + nativeInfo, true);
				ProjectData.ClearProjectError();
			}
		}

		/// <summary>
		/// Calls mnuPopupColumnsPositionClick.
		/// </summary>
		private void mnuPopupColumnsPosition_Click(object sender, EventArgs e)
		{
			bool SetProjectError(Exception exception)
			{
				ProjectData.SetProjectError(exception);
				return true;
			}
			string nativeInfo = "";
			try
			{
				modMain.goConverted.mnuPopupColumnsPositionClick();
			}
			catch (Exception ex) when (SetProjectError(ex) && modOTError.FilterNativeException(modOTError.GetExceptionPointers(), ref nativeInfo))
			{
				// The Err number and description are evaluated as arguments before
				// ClearProjectError runs, so clearing afterwards cannot blank what was logged.
				modOTError.LogError(ex, Information.Err().Number, Information.Err().Description, ex.StackTrace + "\r\n\r\nNATIVE EXCEPTION INFO/STACK:\r\n" + nativeInfo, true);
				ProjectData.ClearProjectError();
			}
		}

		/// <summary>
		/// Calls mnuPopupColumnsIndicatorClick; a new column item needs the whole block copied,
		/// local SetProjectError included, because the when clause depends on it.
		/// </summary>
		private void mnuPopupColumnsIndicator_Click(object sender, EventArgs e)
		{
			bool SetProjectError(Exception exception)
			{
				ProjectData.SetProjectError(exception);
				return true;
			}
			string nativeInfo = "";
			try
			{
				modMain.goConverted.mnuPopupColumnsIndicatorClick();
			}
			catch (Exception ex) when (SetProjectError(ex) && modOTError.FilterNativeException(modOTError.GetExceptionPointers(), ref nativeInfo))
			{
				modOTError.LogError(ex, Information.Err().Number, Information.Err().Description, ex.StackTrace + "\r\n\r\nNATIVE EXCEPTION INFO/STACK:\r\n" + nativeInfo, true);
				ProjectData.ClearProjectError();
			}
		}

		/// <summary>
		/// Calls mnuPopupColumnsStrategyNameClick under the same filter and logging.
		/// </summary>
		private void mnuPopupColumnsStrategyName_Click(object sender, EventArgs e)
		{
			bool SetProjectError(Exception exception)
			{
				ProjectData.SetProjectError(exception);
				return true;
			}
			string nativeInfo = "";
			try
			{
				modMain.goConverted.mnuPopupColumnsStrategyNameClick();
			}
			catch (Exception ex) when (SetProjectError(ex) && modOTError.FilterNativeException(modOTError.GetExceptionPointers(), ref nativeInfo))
			{
				modOTError.LogError(ex, Information.Err().Number, Information.Err().Description, ex.StackTrace + "\r\n\r\nNATIVE EXCEPTION INFO/STACK:\r\n" + nativeInfo, true);
				ProjectData.ClearProjectError();
			}
		}

		/// <summary>
		/// The handler name and its target differ here, AdvToolStripMenuItem_Click calling
		/// mnuPopupColumnsAdvClick, so trace a menu item by the call it makes, not by the handler's
		/// name.
		/// </summary>
		private void AdvToolStripMenuItem_Click(object sender, EventArgs e)
		{
			bool SetProjectError(Exception exception)
			{
				ProjectData.SetProjectError(exception);
				return true;
			}
			string nativeInfo = "";
			try
			{
				modMain.goConverted.mnuPopupColumnsAdvClick();
			}
			catch (Exception ex) when (SetProjectError(ex) && modOTError.FilterNativeException(modOTError.GetExceptionPointers(), ref nativeInfo))
			{
				modOTError.LogError(ex, Information.Err().Number, Information.Err().Description, ex.StackTrace + "\r\n\r\nNATIVE EXCEPTION INFO/STACK:\r\n" + nativeInfo, true);
				ProjectData.ClearProjectError();
			}
		}

		/// <summary>
		/// Calls mnuPopupColumnsBarsClick; as with Adv, the handler's name does not match the
		/// goConverted method it calls.
		/// </summary>
		private void BarsToolStripMenuItem_Click(object sender, EventArgs e)
		{
			bool SetProjectError(Exception exception)
			{
				ProjectData.SetProjectError(exception);
				return true;
			}
			string nativeInfo = "";
			try
			{
				modMain.goConverted.mnuPopupColumnsBarsClick();
			}
			catch (Exception ex) when (SetProjectError(ex) && modOTError.FilterNativeException(modOTError.GetExceptionPointers(), ref nativeInfo))
			{
				modOTError.LogError(ex, Information.Err().Number, Information.Err().Description, ex.StackTrace + "\r\n\r\nNATIVE EXCEPTION INFO/STACK:\r\n" + nativeInfo, true);
				ProjectData.ClearProjectError();
			}
		}

		/// <summary>
		/// Calls mnuPopupColumnsBTNTClick, the first of six BT handlers that differ only in their
		/// target method.
		/// </summary>
		private void BTNTToolStripMenuItem_Click(object sender, EventArgs e)
		{
			bool SetProjectError(Exception exception)
			{
				ProjectData.SetProjectError(exception);
				return true;
			}
			string nativeInfo = "";
			try
			{
				modMain.goConverted.mnuPopupColumnsBTNTClick();
			}
			catch (Exception ex) when (SetProjectError(ex) && modOTError.FilterNativeException(modOTError.GetExceptionPointers(), ref nativeInfo))
			{
				modOTError.LogError(ex, Information.Err().Number, Information.Err().Description, ex.StackTrace + "\r\n\r\nNATIVE EXCEPTION INFO/STACK:\r\n" + nativeInfo, true);
				ProjectData.ClearProjectError();
			}
		}

		/// <summary>
		/// Calls mnuPopupColumnsBTNLClick.
		/// </summary>
		private void BTNLToolStripMenuItem_Click(object sender, EventArgs e)
		{
			bool SetProjectError(Exception exception)
			{
				ProjectData.SetProjectError(exception);
				return true;
			}
			string nativeInfo = "";
			try
			{
				modMain.goConverted.mnuPopupColumnsBTNLClick();
			}
			catch (Exception ex) when (SetProjectError(ex) && modOTError.FilterNativeException(modOTError.GetExceptionPointers(), ref nativeInfo))
			{
				modOTError.LogError(ex, Information.Err().Number, Information.Err().Description, ex.StackTrace + "\r\n\r\nNATIVE EXCEPTION INFO/STACK:\r\n" + nativeInfo, true);
				ProjectData.ClearProjectError();
			}
		}

		/// <summary>
		/// Calls mnuPopupColumnsBTNSClick.
		/// </summary>
		private void BTNSToolStripMenuItem_Click(object sender, EventArgs e)
		{
			bool SetProjectError(Exception exception)
			{
				ProjectData.SetProjectError(exception);
				return true;
			}
			string nativeInfo = "";
			try
			{
				modMain.goConverted.mnuPopupColumnsBTNSClick();
			}
			catch (Exception ex) when (SetProjectError(ex) && modOTError.FilterNativeException(modOTError.GetExceptionPointers(), ref nativeInfo))
			{
				modOTError.LogError(ex, Information.Err().Number, Information.Err().Description, ex.StackTrace + "\r\n\r\nNATIVE EXCEPTION INFO/STACK:\r\n" + nativeInfo, true);
				ProjectData.ClearProjectError();
			}
		}

		/// <summary>
		/// Calls mnuPopupColumnsBTHRClick.
		/// </summary>
		private void BTHRToolStripMenuItem_Click(object sender, EventArgs e)
		{
			bool SetProjectError(Exception exception)
			{
				ProjectData.SetProjectError(exception);
				return true;
			}
			string nativeInfo = "";
			try
			{
				modMain.goConverted.mnuPopupColumnsBTHRClick();
			}
			catch (Exception ex) when (SetProjectError(ex) && modOTError.FilterNativeException(modOTError.GetExceptionPointers(), ref nativeInfo))
			{
				modOTError.LogError(ex, Information.Err().Number, Information.Err().Description, ex.StackTrace + "\r\n\r\nNATIVE EXCEPTION INFO/STACK:\r\n" + nativeInfo, true);
				ProjectData.ClearProjectError();
			}
		}

		/// <summary>
		/// Calls mnuPopupColumnsBTAPRClick.
		/// </summary>
		private void BTAPRToolStripMenuItem_Click(object sender, EventArgs e)
		{
			bool SetProjectError(Exception exception)
			{
				ProjectData.SetProjectError(exception);
				return true;
			}
			string nativeInfo = "";
			try
			{
				modMain.goConverted.mnuPopupColumnsBTAPRClick();
			}
			catch (Exception ex) when (SetProjectError(ex) && modOTError.FilterNativeException(modOTError.GetExceptionPointers(), ref nativeInfo))
			{
				modOTError.LogError(ex, Information.Err().Number, Information.Err().Description, ex.StackTrace + "\r\n\r\nNATIVE EXCEPTION INFO/STACK:\r\n" + nativeInfo, true);
				ProjectData.ClearProjectError();
			}
		}

		/// <summary>
		/// Calls mnuPopupColumnsBTProfClick, the last of the BT group.
		/// </summary>
		private void BTProfToolStripMenuItem_Click(object sender, EventArgs e)
		{
			bool SetProjectError(Exception exception)
			{
				ProjectData.SetProjectError(exception);
				return true;
			}
			string nativeInfo = "";
			try
			{
				modMain.goConverted.mnuPopupColumnsBTProfClick();
			}
			catch (Exception ex) when (SetProjectError(ex) && modOTError.FilterNativeException(modOTError.GetExceptionPointers(), ref nativeInfo))
			{
				modOTError.LogError(ex, Information.Err().Number, Information.Err().Description, ex.StackTrace + "\r\n\r\nNATIVE EXCEPTION INFO/STACK:\r\n" + nativeInfo, true);
				ProjectData.ClearProjectError();
			}
		}

		/// <summary>
		/// Calls mnuPopupColumnsFTNTClick, the first of six FT handlers that mirror the BT group
		/// one for one, each calling its own FT-named method.
		/// </summary>
		private void FTNTToolStripMenuItem_Click(object sender, EventArgs e)
		{
			bool SetProjectError(Exception exception)
			{
				ProjectData.SetProjectError(exception);
				return true;
			}
			string nativeInfo = "";
			try
			{
				modMain.goConverted.mnuPopupColumnsFTNTClick();
			}
			catch (Exception ex) when (SetProjectError(ex) && modOTError.FilterNativeException(modOTError.GetExceptionPointers(), ref nativeInfo))
			{
				modOTError.LogError(ex, Information.Err().Number, Information.Err().Description, ex.StackTrace + "\r\n\r\nNATIVE EXCEPTION INFO/STACK:\r\n" + nativeInfo, true);
				ProjectData.ClearProjectError();
			}
		}

		/// <summary>
		/// Calls mnuPopupColumnsFTNLClick.
		/// </summary>
		private void FTNLToolStripMenuItem_Click(object sender, EventArgs e)
		{
			bool SetProjectError(Exception exception)
			{
				ProjectData.SetProjectError(exception);
				return true;
			}
			string nativeInfo = "";
			try
			{
				modMain.goConverted.mnuPopupColumnsFTNLClick();
			}
			catch (Exception ex) when (SetProjectError(ex) && modOTError.FilterNativeException(modOTError.GetExceptionPointers(), ref nativeInfo))
			{
				modOTError.LogError(ex, Information.Err().Number, Information.Err().Description, ex.StackTrace + "\r\n\r\nNATIVE EXCEPTION INFO/STACK:\r\n" + nativeInfo, true);
				ProjectData.ClearProjectError();
			}
		}

		/// <summary>
		/// Calls mnuPopupColumnsFTNSClick.
		/// </summary>
		private void FTNSToolStripMenuItem_Click(object sender, EventArgs e)
		{
			bool SetProjectError(Exception exception)
			{
				ProjectData.SetProjectError(exception);
				return true;
			}
			string nativeInfo = "";
			try
			{
				modMain.goConverted.mnuPopupColumnsFTNSClick();
			}
			catch (Exception ex) when (SetProjectError(ex) && modOTError.FilterNativeException(modOTError.GetExceptionPointers(), ref nativeInfo))
			{
				modOTError.LogError(ex, Information.Err().Number, Information.Err().Description, ex.StackTrace + "\r\n\r\nNATIVE EXCEPTION INFO/STACK:\r\n" + nativeInfo, true);
				ProjectData.ClearProjectError();
			}
		}

		/// <summary>
		/// Calls mnuPopupColumnsFTHRClick.
		/// </summary>
		private void FTHRToolStripMenuItem_Click(object sender, EventArgs e)
		{
			bool SetProjectError(Exception exception)
			{
				ProjectData.SetProjectError(exception);
				return true;
			}
			string nativeInfo = "";
			try
			{
				modMain.goConverted.mnuPopupColumnsFTHRClick();
			}
			catch (Exception ex) when (SetProjectError(ex) && modOTError.FilterNativeException(modOTError.GetExceptionPointers(), ref nativeInfo))
			{
				modOTError.LogError(ex, Information.Err().Number, Information.Err().Description, ex.StackTrace + "\r\n\r\nNATIVE EXCEPTION INFO/STACK:\r\n" + nativeInfo, true);
				ProjectData.ClearProjectError();
			}
		}

		/// <summary>
		/// Calls mnuPopupColumnsFTAPRClick.
		/// </summary>
		private void FTAPRToolStripMenuItem_Click(object sender, EventArgs e)
		{
			bool SetProjectError(Exception exception)
			{
				ProjectData.SetProjectError(exception);
				return true;
			}
			string nativeInfo = "";
			try
			{
				modMain.goConverted.mnuPopupColumnsFTAPRClick();
			}
			catch (Exception ex) when (SetProjectError(ex) && modOTError.FilterNativeException(modOTError.GetExceptionPointers(), ref nativeInfo))
			{
				modOTError.LogError(ex, Information.Err().Number, Information.Err().Description, ex.StackTrace + "\r\n\r\nNATIVE EXCEPTION INFO/STACK:\r\n" + nativeInfo, true);
				ProjectData.ClearProjectError();
			}
		}

		/// <summary>
		/// Calls mnuPopupColumnsFTProfClick, the last of the FT group.
		/// </summary>
		private void FTProfToolStripMenuItem_Click(object sender, EventArgs e)
		{
			bool SetProjectError(Exception exception)
			{
				ProjectData.SetProjectError(exception);
				return true;
			}
			string nativeInfo = "";
			try
			{
				modMain.goConverted.mnuPopupColumnsFTProfClick();
			}
			catch (Exception ex) when (SetProjectError(ex) && modOTError.FilterNativeException(modOTError.GetExceptionPointers(), ref nativeInfo))
			{
				modOTError.LogError(ex, Information.Err().Number, Information.Err().Description, ex.StackTrace + "\r\n\r\nNATIVE EXCEPTION INFO/STACK:\r\n" + nativeInfo, true);
				ProjectData.ClearProjectError();
			}
		}

		/// <summary>
		/// Calls mnuPopupColumnsCloseClick; the handler does nothing after the call, so whatever
		/// the callee changes takes effect with no further work here.
		/// </summary>
		private void CloseToolStripMenuItem_Click(object sender, EventArgs e)
		{
			bool SetProjectError(Exception exception)
			{
				ProjectData.SetProjectError(exception);
				return true;
			}
			string nativeInfo = "";
			try
			{
				modMain.goConverted.mnuPopupColumnsCloseClick();
			}
			catch (Exception ex) when (SetProjectError(ex) && modOTError.FilterNativeException(modOTError.GetExceptionPointers(), ref nativeInfo))
			{
				modOTError.LogError(ex, Information.Err().Number, Information.Err().Description, ex.StackTrace + "\r\n\r\nNATIVE EXCEPTION INFO/STACK:\r\n" + nativeInfo, true);
				ProjectData.ClearProjectError();
			}
		}

		/// <summary>
		/// Calls mnuPopupColumnsHighClick.
		/// </summary>
		private void HighToolStripMenuItem_Click(object sender, EventArgs e)
		{
			bool SetProjectError(Exception exception)
			{
				ProjectData.SetProjectError(exception);
				return true;
			}
			string nativeInfo = "";
			try
			{
				modMain.goConverted.mnuPopupColumnsHighClick();
			}
			catch (Exception ex) when (SetProjectError(ex) && modOTError.FilterNativeException(modOTError.GetExceptionPointers(), ref nativeInfo))
			{
				modOTError.LogError(ex, Information.Err().Number, Information.Err().Description, ex.StackTrace + "\r\n\r\nNATIVE EXCEPTION INFO/STACK:\r\n" + nativeInfo, true);
				ProjectData.ClearProjectError();
			}
		}

		/// <summary>
		/// Calls mnuPopupColumnsLowClick.
		/// </summary>
		private void LowToolStripMenuItem_Click(object sender, EventArgs e)
		{
			bool SetProjectError(Exception exception)
			{
				ProjectData.SetProjectError(exception);
				return true;
			}
			string nativeInfo = "";
			try
			{
				modMain.goConverted.mnuPopupColumnsLowClick();
			}
			catch (Exception ex) when (SetProjectError(ex) && modOTError.FilterNativeException(modOTError.GetExceptionPointers(), ref nativeInfo))
			{
				modOTError.LogError(ex, Information.Err().Number, Information.Err().Description, ex.StackTrace + "\r\n\r\nNATIVE EXCEPTION INFO/STACK:\r\n" + nativeInfo, true);
				ProjectData.ClearProjectError();
			}
		}

		/// <summary>
		/// Calls mnuPopupColumnsOpenClick.
		/// </summary>
		private void OpenToolStripMenuItem_Click(object sender, EventArgs e)
		{
			bool SetProjectError(Exception exception)
			{
				ProjectData.SetProjectError(exception);
				return true;
			}
			string nativeInfo = "";
			try
			{
				modMain.goConverted.mnuPopupColumnsOpenClick();
			}
			catch (Exception ex) when (SetProjectError(ex) && modOTError.FilterNativeException(modOTError.GetExceptionPointers(), ref nativeInfo))
			{
				modOTError.LogError(ex, Information.Err().Number, Information.Err().Description, ex.StackTrace + "\r\n\r\nNATIVE EXCEPTION INFO/STACK:\r\n" + nativeInfo, true);
				ProjectData.ClearProjectError();
			}
		}

		/// <summary>
		/// Calls mnuPopupColumnsVolumeClick.
		/// </summary>
		private void VolumeToolStripMenuItem_Click(object sender, EventArgs e)
		{
			bool SetProjectError(Exception exception)
			{
				ProjectData.SetProjectError(exception);
				return true;
			}
			string nativeInfo = "";
			try
			{
				modMain.goConverted.mnuPopupColumnsVolumeClick();
			}
			catch (Exception ex) when (SetProjectError(ex) && modOTError.FilterNativeException(modOTError.GetExceptionPointers(), ref nativeInfo))
			{
				modOTError.LogError(ex, Information.Err().Number, Information.Err().Description, ex.StackTrace + "\r\n\r\nNATIVE EXCEPTION INFO/STACK:\r\n" + nativeInfo, true);
				ProjectData.ClearProjectError();
			}
		}

		/// <summary>
		/// Calls mnuPopupColumnsATRClick.
		/// </summary>
		private void ATRToolStripMenuItem_Click(object sender, EventArgs e)
		{
			bool SetProjectError(Exception exception)
			{
				ProjectData.SetProjectError(exception);
				return true;
			}
			string nativeInfo = "";
			try
			{
				modMain.goConverted.mnuPopupColumnsATRClick();
			}
			catch (Exception ex) when (SetProjectError(ex) && modOTError.FilterNativeException(modOTError.GetExceptionPointers(), ref nativeInfo))
			{
				modOTError.LogError(ex, Information.Err().Number, Information.Err().Description, ex.StackTrace + "\r\n\r\nNATIVE EXCEPTION INFO/STACK:\r\n" + nativeInfo, true);
				ProjectData.ClearProjectError();
			}
		}

		/// <summary>
		/// Calls mnuPopupColumnsExchangeClick.
		/// </summary>
		private void ExchangeToolStripMenuItem_Click(object sender, EventArgs e)
		{
			bool SetProjectError(Exception exception)
			{
				ProjectData.SetProjectError(exception);
				return true;
			}
			string nativeInfo = "";
			try
			{
				modMain.goConverted.mnuPopupColumnsExchangeClick();
			}
			catch (Exception ex) when (SetProjectError(ex) && modOTError.FilterNativeException(modOTError.GetExceptionPointers(), ref nativeInfo))
			{
				modOTError.LogError(ex, Information.Err().Number, Information.Err().Description, ex.StackTrace + "\r\n\r\nNATIVE EXCEPTION INFO/STACK:\r\n" + nativeInfo, true);
				ProjectData.ClearProjectError();
			}
		}

		/// <summary>
		/// Last handler, calling mnuPopupColumnsNameClick, which is separate from the PatternName
		/// and StrategyName methods called above.
		/// </summary>
		private void NameToolStripMenuItem_Click(object sender, EventArgs e)
		{
			bool SetProjectError(Exception exception)
			{
				ProjectData.SetProjectError(exception);
				return true;
			}
			string nativeInfo = "";
			try
			{
				modMain.goConverted.mnuPopupColumnsNameClick();
			}
			catch (Exception ex) when (SetProjectError(ex) && modOTError.FilterNativeException(modOTError.GetExceptionPointers(), ref nativeInfo))
			{
				// As in every handler, the final true argument to LogError is passed unchanged, so
				// a change to how these errors are logged has to be made in every handler.
				modOTError.LogError(ex, Information.Err().Number, Information.Err().Description, ex.StackTrace + "\r\n\r\nNATIVE EXCEPTION INFO/STACK:\r\n" + nativeInfo, true);
				ProjectData.ClearProjectError();
			}
		}
	}
}
