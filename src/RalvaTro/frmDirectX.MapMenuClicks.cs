/*
 * Routes clicks on the main form's popup menu items to same-named methods on modMain.goConverted,
 * with one handler per item. Each handler makes a single call inside a try block. Its catch uses
 * an exception filter: RegisterProjectError first copies the exception into the Visual Basic Err
 * state, then modOTError.FilterNativeException decides whether to catch it and fills in a native
 * stack string. A caught exception is logged through modOTError.LogError with the Err number and
 * description plus both stack traces, and the Err state is then cleared. The handlers keep no
 * state of their own; whatever a menu command acts on is reached through modMain.goConverted.
 */
using System;
using System.ComponentModel;
using System.Diagnostics;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using DravoNo;
using System.Runtime.InteropServices;

namespace RalvaTro
{
	public partial class frmDirectX : frmBase, frmDirectX._frmDirectX, IVTMDIMainUIPopup
	{
        /// <summary>
        /// Every catch filter in this file calls this as its first clause. It always returns true,
        /// so the &amp;&amp; never short-circuits and FilterNativeException always runs. Its side
        /// effect happens while the filter is evaluated, before the catch body reads
        /// Information.Err().
        /// </summary>
        private static bool RegisterProjectError(Exception ex)
        {
            // After this call, Information.Err().Number and Information.Err().Description describe
            // ex, and every catch block below passes those values to LogError.
            ProjectData.SetProjectError(ex);
            return true;
        }

        /// <summary>
        /// Renames a sector. All of the work is in goConverted.mnuPopupRenameSectorClick; this
        /// method adds only the error wrapper that every handler here shares.
        /// </summary>
        private void mnuPopupRenameSector_Click(System.Object sender, System.EventArgs e)
        {
            // A ref argument must be definitely assigned, so it starts empty. If
            // FilterNativeException leaves it unchanged, the log gets an empty native section
            // after the heading.
            string nativeStackTrace = String.Empty;
            // If FilterNativeException returns false, the catch is skipped and the exception goes
            // on to the caller. The Err state set by RegisterProjectError stays set, because
            // ClearProjectError is only reached inside the catch.
            try
            {
                // goConverted is not checked for null here. A null value raises
                // NullReferenceException, which passes through the same filter and logging as any
                // other exception.
                modMain.goConverted.mnuPopupRenameSectorClick();
            }
            catch (Exception ex) when( RegisterProjectError(ex) && modOTError.FilterNativeException(modOTError.GetExceptionPointers(), ref nativeStackTrace))
            {
                                // The fourth argument joins the managed trace, a blank line, a
                                // fixed heading and the native trace, for example "at
                                // A.B()\r\n\r\nNATIVE EXCEPTION INFO/STACK:\r\n" followed by
                                // whatever the filter wrote.
                                modOTError.LogError(ex, Information.Err().Number, Information.Err().Description, ex.StackTrace + "\r\n\r\nNATIVE EXCEPTION INFO/STACK:\r\n" + nativeStackTrace, true);
                                // Resets the Err state set in the filter, so a later read of
                                // Information.Err() does not still report this exception.
                                ProjectData.ClearProjectError();
            }
        }

        /// <summary>
        /// Deletes a sector through goConverted, using the same wrapper as the rename handler
        /// above.
        /// </summary>
        private void mnuPopupDeleteSector_Click(System.Object sender, System.EventArgs e)
        {
            string nativeStackTrace = String.Empty;
            try
            {
                // No sector is passed from here, so whichever sector is affected is chosen inside
                // goConverted.
                modMain.goConverted.mnuPopupDeleteSectorClick();
            }
            catch (Exception ex) when( RegisterProjectError(ex) && modOTError.FilterNativeException(modOTError.GetExceptionPointers(), ref nativeStackTrace))
            {
                                modOTError.LogError(ex, Information.Err().Number, Information.Err().Description, ex.StackTrace + "\r\n\r\nNATIVE EXCEPTION INFO/STACK:\r\n" + nativeStackTrace, true);
                                ProjectData.ClearProjectError();
            }
        }

        /// <summary>
        /// The called method is mnuPopupAddMarketScanGroupClick, whose name differs from this
        /// handler's name. Search for the called name when tracing this menu item.
        /// </summary>
        private void mnuPopupAddScanGroup_Click(System.Object sender, System.EventArgs e)
        {
            string nativeStackTrace = String.Empty;
            try
            {
                modMain.goConverted.mnuPopupAddMarketScanGroupClick();
            }
            catch (Exception ex) when( RegisterProjectError(ex) && modOTError.FilterNativeException(modOTError.GetExceptionPointers(), ref nativeStackTrace))
            {
                                modOTError.LogError(ex, Information.Err().Number, Information.Err().Description, ex.StackTrace + "\r\n\r\nNATIVE EXCEPTION INFO/STACK:\r\n" + nativeStackTrace, true);
                                ProjectData.ClearProjectError();
            }
        }

        /// <summary>
        /// Adds a correlated group. Like the other handlers, it ignores both event arguments.
        /// </summary>
        private void mnuPopupAddCorrelatedGroup_Click(System.Object sender, System.EventArgs e)
        {
            string nativeStackTrace = String.Empty;
            try
            {
                // Any exception from the call, including one caused by goConverted being null, is
                // filtered and logged as in the handlers above.
                modMain.goConverted.mnuPopupAddCorrelatedGroupClick();
            }
            catch (Exception ex) when( RegisterProjectError(ex) && modOTError.FilterNativeException(modOTError.GetExceptionPointers(), ref nativeStackTrace))
            {
                                modOTError.LogError(ex, Information.Err().Number, Information.Err().Description, ex.StackTrace + "\r\n\r\nNATIVE EXCEPTION INFO/STACK:\r\n" + nativeStackTrace, true);
                                ProjectData.ClearProjectError();
            }
        }

        /// <summary>
        /// Public handlers like this one use the eventSender/eventArgs parameter names, while
        /// private ones use sender/e. The wrapper is identical in both forms, and neither argument
        /// is read.
        /// </summary>
        public void mnuPopupPlaybackBookmarks_Click(System.Object eventSender, System.EventArgs eventArgs)
        {
            string nativeStackTrace = String.Empty;
            try
            {
                // The click carries no data into goConverted, so the bookmarks used come from its
                // own state.
                modMain.goConverted.mnuPopupPlaybackBookmarksClick();
            }
            catch (Exception ex) when( RegisterProjectError(ex) && modOTError.FilterNativeException(modOTError.GetExceptionPointers(), ref nativeStackTrace))
            {
                                modOTError.LogError(ex, Information.Err().Number, Information.Err().Description, ex.StackTrace + "\r\n\r\nNATIVE EXCEPTION INFO/STACK:\r\n" + nativeStackTrace, true);
                                ProjectData.ClearProjectError();
            }
        }

        /// <summary>
        /// Forwards the lab-mode command. Like every handler here, it has no return value and
        /// reports failure only through the log.
        /// </summary>
        public void mnuPopupPlaybackLabmode_Click(System.Object eventSender, System.EventArgs eventArgs)
        {
            string nativeStackTrace = String.Empty;
            try
            {
                modMain.goConverted.mnuPopupPlaybackLabmodeClick();
            }
            catch (Exception ex) when( RegisterProjectError(ex) && modOTError.FilterNativeException(modOTError.GetExceptionPointers(), ref nativeStackTrace))
            {
                                modOTError.LogError(ex, Information.Err().Number, Information.Err().Description, ex.StackTrace + "\r\n\r\nNATIVE EXCEPTION INFO/STACK:\r\n" + nativeStackTrace, true);
                                ProjectData.ClearProjectError();
            }
        }

        /// <summary>
        /// Closes a position. No position is passed from this method, so the target is chosen by
        /// goConverted.mnuPopupPositionsClosePositionClick.
        /// </summary>
        public void mnuPopupPositionsClosePosition_Click(System.Object eventSender, System.EventArgs eventArgs)
        {
            string nativeStackTrace = String.Empty;
            try
            {
                modMain.goConverted.mnuPopupPositionsClosePositionClick();
            }
            catch (Exception ex) when( RegisterProjectError(ex) && modOTError.FilterNativeException(modOTError.GetExceptionPointers(), ref nativeStackTrace))
            {
                                modOTError.LogError(ex, Information.Err().Number, Information.Err().Description, ex.StackTrace + "\r\n\r\nNATIVE EXCEPTION INFO/STACK:\r\n" + nativeStackTrace, true);
                                ProjectData.ClearProjectError();
            }
        }

        /// <summary>
        /// Opens position properties through goConverted, with the same filter and logging as the
        /// close handler.
        /// </summary>
        public void mnuPopupPositionsProperties_Click(System.Object eventSender, System.EventArgs eventArgs)
        {
            string nativeStackTrace = String.Empty;
            try
            {
                modMain.goConverted.mnuPopupPositionsPropertiesClick();
            }
            catch (Exception ex) when( RegisterProjectError(ex) && modOTError.FilterNativeException(modOTError.GetExceptionPointers(), ref nativeStackTrace))
            {
                                modOTError.LogError(ex, Information.Err().Number, Information.Err().Description, ex.StackTrace + "\r\n\r\nNATIVE EXCEPTION INFO/STACK:\r\n" + nativeStackTrace, true);
                                ProjectData.ClearProjectError();
            }
        }

        /// <summary>
        /// Edits an alert. The alert is not identified here; goConverted decides which alert is
        /// edited.
        /// </summary>
        public void mnuPopupAlertsEdit_Click(System.Object eventSender, System.EventArgs eventArgs)
        {
            string nativeStackTrace = String.Empty;
            try
            {
                modMain.goConverted.mnuPopupAlertsEditClick();
            }
            catch (Exception ex) when( RegisterProjectError(ex) && modOTError.FilterNativeException(modOTError.GetExceptionPointers(), ref nativeStackTrace))
            {
                                modOTError.LogError(ex, Information.Err().Number, Information.Err().Description, ex.StackTrace + "\r\n\r\nNATIVE EXCEPTION INFO/STACK:\r\n" + nativeStackTrace, true);
                                ProjectData.ClearProjectError();
            }
        }

        /// <summary>
        /// Deletes an alert through goConverted, under the same error wrapper.
        /// </summary>
        public void mnuPopupAlertsDelete_Click(System.Object eventSender, System.EventArgs eventArgs)
        {
            string nativeStackTrace = String.Empty;
            try
            {
                modMain.goConverted.mnuPopupAlertsDeleteClick();
            }
            catch (Exception ex) when( RegisterProjectError(ex) && modOTError.FilterNativeException(modOTError.GetExceptionPointers(), ref nativeStackTrace))
            {
                                modOTError.LogError(ex, Information.Err().Number, Information.Err().Description, ex.StackTrace + "\r\n\r\nNATIVE EXCEPTION INFO/STACK:\r\n" + nativeStackTrace, true);
                                ProjectData.ClearProjectError();
            }
        }

        /// <summary>
        /// Deletes all alerts. This handler and the four alert-delete variants below each call a
        /// separate goConverted method, and any selection of which alerts to remove happens there.
        /// </summary>
        public void mnuPopupAlertsDeleteAll_Click(System.Object eventSender, System.EventArgs eventArgs)
        {
            string nativeStackTrace = String.Empty;
            try
            {
                // An exception raised part-way through the call is logged and then swallowed, so
                // the click returns normally whatever was done before the failure.
                modMain.goConverted.mnuPopupAlertsDeleteAllClick();
            }
            catch (Exception ex) when( RegisterProjectError(ex) && modOTError.FilterNativeException(modOTError.GetExceptionPointers(), ref nativeStackTrace))
            {
                                modOTError.LogError(ex, Information.Err().Number, Information.Err().Description, ex.StackTrace + "\r\n\r\nNATIVE EXCEPTION INFO/STACK:\r\n" + nativeStackTrace, true);
                                ProjectData.ClearProjectError();
            }
        }

        /// <summary>
        /// Loads all data through goConverted. The handler itself adds no argument and no check.
        /// </summary>
        public void mnuPopupLoadAllData_Click(System.Object eventSender, System.EventArgs eventArgs)
        {
            string nativeStackTrace = String.Empty;
            try
            {
                modMain.goConverted.mnuPopupLoadAllDataClick();
            }
            catch (Exception ex) when( RegisterProjectError(ex) && modOTError.FilterNativeException(modOTError.GetExceptionPointers(), ref nativeStackTrace))
            {
                                modOTError.LogError(ex, Information.Err().Number, Information.Err().Description, ex.StackTrace + "\r\n\r\nNATIVE EXCEPTION INFO/STACK:\r\n" + nativeStackTrace, true);
                                ProjectData.ClearProjectError();
            }
        }

        /// <summary>
        /// One of the alert-delete variants described above.
        /// </summary>
        public void mnuPopupAlertsDeleteAllWatchlistItems_Click(System.Object eventSender, System.EventArgs eventArgs)
        {
            string nativeStackTrace = String.Empty;
            try
            {
                modMain.goConverted.mnuPopupAlertsDeleteAllWatchlistItemsClick();
            }
            catch (Exception ex) when( RegisterProjectError(ex) && modOTError.FilterNativeException(modOTError.GetExceptionPointers(), ref nativeStackTrace))
            {
                                modOTError.LogError(ex, Information.Err().Number, Information.Err().Description, ex.StackTrace + "\r\n\r\nNATIVE EXCEPTION INFO/STACK:\r\n" + nativeStackTrace, true);
                                ProjectData.ClearProjectError();
            }
        }

        /// <summary>
        /// Same pattern, forwarding to mnuPopupAlertsDeleteAllFiredClick.
        /// </summary>
        public void mnuPopupAlertsDeleteAllFired_Click(System.Object eventSender, System.EventArgs eventArgs)
        {
            string nativeStackTrace = String.Empty;
            try
            {
                modMain.goConverted.mnuPopupAlertsDeleteAllFiredClick();
            }
            catch (Exception ex) when( RegisterProjectError(ex) && modOTError.FilterNativeException(modOTError.GetExceptionPointers(), ref nativeStackTrace))
            {
                                modOTError.LogError(ex, Information.Err().Number, Information.Err().Description, ex.StackTrace + "\r\n\r\nNATIVE EXCEPTION INFO/STACK:\r\n" + nativeStackTrace, true);
                                ProjectData.ClearProjectError();
            }
        }

        /// <summary>
        /// Same pattern, forwarding to mnuPopupAlertsDeleteAllAcknowledgedClick.
        /// </summary>
        public void mnuPopupAlertsDeleteAllAcknowledged_Click(System.Object eventSender, System.EventArgs eventArgs)
        {
            string nativeStackTrace = String.Empty;
            try
            {
                modMain.goConverted.mnuPopupAlertsDeleteAllAcknowledgedClick();
            }
            catch (Exception ex) when( RegisterProjectError(ex) && modOTError.FilterNativeException(modOTError.GetExceptionPointers(), ref nativeStackTrace))
            {
                                modOTError.LogError(ex, Information.Err().Number, Information.Err().Description, ex.StackTrace + "\r\n\r\nNATIVE EXCEPTION INFO/STACK:\r\n" + nativeStackTrace, true);
                                ProjectData.ClearProjectError();
            }
        }

        /// <summary>
        /// Same pattern, forwarding to mnuPopupAlertsDeleteAllUnacknowledgedClick.
        /// </summary>
        public void mnuPopupAlertsDeleteAllUnacknowledged_Click(System.Object eventSender, System.EventArgs eventArgs)
        {
            string nativeStackTrace = String.Empty;
            try
            {
                modMain.goConverted.mnuPopupAlertsDeleteAllUnacknowledgedClick();
            }
            catch (Exception ex) when( RegisterProjectError(ex) && modOTError.FilterNativeException(modOTError.GetExceptionPointers(), ref nativeStackTrace))
            {
                                modOTError.LogError(ex, Information.Err().Number, Information.Err().Description, ex.StackTrace + "\r\n\r\nNATIVE EXCEPTION INFO/STACK:\r\n" + nativeStackTrace, true);
                                ProjectData.ClearProjectError();
            }
        }

        /// <summary>
        /// Forwards the reload command. A separate handler below forwards the reload-all command to
        /// a different goConverted method.
        /// </summary>
        public void mnuPopupReload_Click(System.Object eventSender, System.EventArgs eventArgs)
        {
            string nativeStackTrace = String.Empty;
            try
            {
                modMain.goConverted.mnuPopupReloadClick();
            }
            catch (Exception ex) when( RegisterProjectError(ex) && modOTError.FilterNativeException(modOTError.GetExceptionPointers(), ref nativeStackTrace))
            {
                                modOTError.LogError(ex, Information.Err().Number, Information.Err().Description, ex.StackTrace + "\r\n\r\nNATIVE EXCEPTION INFO/STACK:\r\n" + nativeStackTrace, true);
                                ProjectData.ClearProjectError();
            }
        }

        /// <summary>
        /// Forwards reload-all-data. Its errors are logged in the same format as every other
        /// handler's.
        /// </summary>
        public void mnuPopupReloadAllData_Click(System.Object eventSender, System.EventArgs eventArgs)
        {
            string nativeStackTrace = String.Empty;
            try
            {
                modMain.goConverted.mnuPopupReloadAllDataClick();
            }
            catch (Exception ex) when( RegisterProjectError(ex) && modOTError.FilterNativeException(modOTError.GetExceptionPointers(), ref nativeStackTrace))
            {
                                modOTError.LogError(ex, Information.Err().Number, Information.Err().Description, ex.StackTrace + "\r\n\r\nNATIVE EXCEPTION INFO/STACK:\r\n" + nativeStackTrace, true);
                                ProjectData.ClearProjectError();
            }
        }

        /// <summary>
        /// Creates a new clock. This is one of only two handlers in the file that check goConverted
        /// for null before calling it.
        /// </summary>
        private void mnuPopupLeadingIndicatorNewClock_Click(System.Object sender, System.EventArgs e)
        {
            string nativeStackTrace = String.Empty;
            try
            {
			// When goConverted is null the call is skipped, so the click does nothing and nothing
			// is logged. Without the check, the handler would log a NullReferenceException
			// instead.
			if ( modMain.goConverted != null)
                modMain.goConverted.mnuPopupLeadingIndicatorNewClockClick();
            }
            catch (Exception ex) when( RegisterProjectError(ex) && modOTError.FilterNativeException(modOTError.GetExceptionPointers(), ref nativeStackTrace))
            {
                                modOTError.LogError(ex, Information.Err().Number, Information.Err().Description, ex.StackTrace + "\r\n\r\nNATIVE EXCEPTION INFO/STACK:\r\n" + nativeStackTrace, true);
                                ProjectData.ClearProjectError();
            }
        }

        /// <summary>
        /// Adds a new chart-book page, guarded by the same null check as the new-clock handler.
        /// </summary>
        private void mnuPopupChartBookNewPage_Click(System.Object sender, System.EventArgs e)
        {
            string nativeStackTrace = String.Empty;
            try
            {
			// A null goConverted makes this click a silent no-op instead of a logged error.
			if ( modMain.goConverted != null)
                modMain.goConverted.mnuPopupChartBookNewPageClick();
            }
            catch (Exception ex) when( RegisterProjectError(ex) && modOTError.FilterNativeException(modOTError.GetExceptionPointers(), ref nativeStackTrace))
            {
                                modOTError.LogError(ex, Information.Err().Number, Information.Err().Description, ex.StackTrace + "\r\n\r\nNATIVE EXCEPTION INFO/STACK:\r\n" + nativeStackTrace, true);
                                ProjectData.ClearProjectError();
            }
        }

        /// <summary>
        /// Opens leading-indicator properties. No null check is made on goConverted, unlike the two
        /// handlers above.
        /// </summary>
        public void mnuPopupLeadingIndicatorProperties_Click(System.Object eventSender, System.EventArgs eventArgs)
        {
            string nativeStackTrace = String.Empty;
            try
            {
                modMain.goConverted.mnuPopupLeadingIndicatorPropertiesClick();
            }
            catch (Exception ex) when( RegisterProjectError(ex) && modOTError.FilterNativeException(modOTError.GetExceptionPointers(), ref nativeStackTrace))
            {
                                modOTError.LogError(ex, Information.Err().Number, Information.Err().Description, ex.StackTrace + "\r\n\r\nNATIVE EXCEPTION INFO/STACK:\r\n" + nativeStackTrace, true);
                                ProjectData.ClearProjectError();
            }
        }

        /// <summary>
        /// Enables a leading indicator. The choice of indicator is made inside goConverted, not
        /// from the event arguments.
        /// </summary>
        public void mnuPopupLeadingIndicatorEnable_Click(System.Object eventSender, System.EventArgs eventArgs)
        {
            string nativeStackTrace = String.Empty;
            try
            {
                modMain.goConverted.mnuPopupLeadingIndicatorEnableClick();
            }
            catch (Exception ex) when( RegisterProjectError(ex) && modOTError.FilterNativeException(modOTError.GetExceptionPointers(), ref nativeStackTrace))
            {
                                modOTError.LogError(ex, Information.Err().Number, Information.Err().Description, ex.StackTrace + "\r\n\r\nNATIVE EXCEPTION INFO/STACK:\r\n" + nativeStackTrace, true);
                                ProjectData.ClearProjectError();
            }
        }

        /// <summary>
        /// Silences a leading indicator through goConverted, with the standard wrapper.
        /// </summary>
        public void mnuPopupLeadingIndicatorSilence_Click(System.Object eventSender, System.EventArgs eventArgs)
        {
            string nativeStackTrace = String.Empty;
            try
            {
                modMain.goConverted.mnuPopupLeadingIndicatorSilenceClick();
            }
            catch (Exception ex) when( RegisterProjectError(ex) && modOTError.FilterNativeException(modOTError.GetExceptionPointers(), ref nativeStackTrace))
            {
                                modOTError.LogError(ex, Information.Err().Number, Information.Err().Description, ex.StackTrace + "\r\n\r\nNATIVE EXCEPTION INFO/STACK:\r\n" + nativeStackTrace, true);
                                ProjectData.ClearProjectError();
            }
        }

        /// <summary>
        /// Private handler that forwards enable-all. It has the same body shape as the public
        /// single-item enable handler.
        /// </summary>
        private void mnuPopupLeadingIndicatorEnableAll_Click(System.Object sender, System.EventArgs e)
        {
            string nativeStackTrace = String.Empty;
            try
            {
                modMain.goConverted.mnuPopupLeadingIndicatorEnableAllClick();
            }
            catch (Exception ex) when( RegisterProjectError(ex) && modOTError.FilterNativeException(modOTError.GetExceptionPointers(), ref nativeStackTrace))
            {
                                modOTError.LogError(ex, Information.Err().Number, Information.Err().Description, ex.StackTrace + "\r\n\r\nNATIVE EXCEPTION INFO/STACK:\r\n" + nativeStackTrace, true);
                                ProjectData.ClearProjectError();
            }
        }

        /// <summary>
        /// Private handler that forwards silence-all, the bulk counterpart of the silence handler
        /// above.
        /// </summary>
        private void mnuPopupLeadingIndicatorSilenceAll_Click(System.Object sender, System.EventArgs e)
        {
            string nativeStackTrace = String.Empty;
            try
            {
                modMain.goConverted.mnuPopupLeadingIndicatorSilenceAllClick();
            }
            catch (Exception ex) when( RegisterProjectError(ex) && modOTError.FilterNativeException(modOTError.GetExceptionPointers(), ref nativeStackTrace))
            {
                                modOTError.LogError(ex, Information.Err().Number, Information.Err().Description, ex.StackTrace + "\r\n\r\nNATIVE EXCEPTION INFO/STACK:\r\n" + nativeStackTrace, true);
                                ProjectData.ClearProjectError();
            }
        }

        /// <summary>
        /// The only handler in the file that reads its sender. It takes the folder path from the
        /// clicked item, so several menu items can share this one method.
        /// </summary>
        public void mnuPopupLeadingIndicatorAddClock_Click(System.Object sender, System.EventArgs eventArgs)
        {
            string nativeStackTrace = String.Empty;
            try
            {
                // A sender that is not a ToolStripItem throws InvalidCastException here, and a
                // null sender fails on the Tag read. Both go through the filter and are logged
                // like any other error.
                ToolStripItem MenuItem = (ToolStripItem)sender;
                // Tag holds the folder path for each item. Conversions.ToString turns the object
                // Tag into the string that goConverted receives.
                string FolderPath = Conversions.ToString(MenuItem.Tag);
                // The folder path is the only value any handler in this file passes into
                // goConverted.
                modMain.goConverted.mnuPopupLeadingIndicatorAddClockClick(FolderPath);
            }
            catch (Exception ex) when( RegisterProjectError(ex) && modOTError.FilterNativeException(modOTError.GetExceptionPointers(), ref nativeStackTrace))
            {
                                modOTError.LogError(ex, Information.Err().Number, Information.Err().Description, ex.StackTrace + "\r\n\r\nNATIVE EXCEPTION INFO/STACK:\r\n" + nativeStackTrace, true);
                                ProjectData.ClearProjectError();
            }
        }

        /// <summary>
        /// Removes a clock. Unlike the add handler, it passes no folder, so goConverted picks what
        /// to remove.
        /// </summary>
        public void mnuPopupLeadingIndicatorRemoveClock_Click(System.Object eventSender, System.EventArgs eventArgs)
        {
            string nativeStackTrace = String.Empty;
            try
            {
                modMain.goConverted.mnuPopupLeadingIndicatorRemoveClockClick();
            }
            catch (Exception ex) when( RegisterProjectError(ex) && modOTError.FilterNativeException(modOTError.GetExceptionPointers(), ref nativeStackTrace))
            {
                                modOTError.LogError(ex, Information.Err().Number, Information.Err().Description, ex.StackTrace + "\r\n\r\nNATIVE EXCEPTION INFO/STACK:\r\n" + nativeStackTrace, true);
                                ProjectData.ClearProjectError();
            }
        }

        /// <summary>
        /// Enables the geometry server. Enabling and disabling are separate menu items with
        /// separate goConverted methods.
        /// </summary>
        public void mnuPopupLeadingIndicatorEnableGeometryServer_Click(System.Object eventSender, System.EventArgs eventArgs)
        {
            string nativeStackTrace = String.Empty;
            try
            {
                modMain.goConverted.mnuPopupLeadingIndicatorEnableGeometryServerClick();
            }
            catch (Exception ex) when( RegisterProjectError(ex) && modOTError.FilterNativeException(modOTError.GetExceptionPointers(), ref nativeStackTrace))
            {
                                modOTError.LogError(ex, Information.Err().Number, Information.Err().Description, ex.StackTrace + "\r\n\r\nNATIVE EXCEPTION INFO/STACK:\r\n" + nativeStackTrace, true);
                                ProjectData.ClearProjectError();
            }
        }

        /// <summary>
        /// Disables the geometry server, the counterpart of the enable handler above.
        /// </summary>
        public void mnuPopupLeadingIndicatorDisableGeometryServer_Click(System.Object eventSender, System.EventArgs eventArgs)
        {
            string nativeStackTrace = String.Empty;
            try
            {
                modMain.goConverted.mnuPopupLeadingIndicatorDisableGeometryServerClick();
            }
            catch (Exception ex) when( RegisterProjectError(ex) && modOTError.FilterNativeException(modOTError.GetExceptionPointers(), ref nativeStackTrace))
            {
                                modOTError.LogError(ex, Information.Err().Number, Information.Err().Description, ex.StackTrace + "\r\n\r\nNATIVE EXCEPTION INFO/STACK:\r\n" + nativeStackTrace, true);
                                ProjectData.ClearProjectError();
            }
        }

        /// <summary>
        /// Opens playback properties through goConverted.
        /// </summary>
        public void mnuPopupPlaybackProperties_Click(System.Object eventSender, System.EventArgs eventArgs)
        {
            string nativeStackTrace = String.Empty;
            try
            {
                modMain.goConverted.mnuPopupPlaybackPropertiesClick();
            }
            catch (Exception ex) when( RegisterProjectError(ex) && modOTError.FilterNativeException(modOTError.GetExceptionPointers(), ref nativeStackTrace))
            {
                                modOTError.LogError(ex, Information.Err().Number, Information.Err().Description, ex.StackTrace + "\r\n\r\nNATIVE EXCEPTION INFO/STACK:\r\n" + nativeStackTrace, true);
                                ProjectData.ClearProjectError();
            }
        }

        /// <summary>
        /// Pauses playback. Any check that playback is running happens inside goConverted, since
        /// this handler forwards the click without a guard.
        /// </summary>
        public void mnuPopupPlaybackPause_Click(System.Object eventSender, System.EventArgs eventArgs)
        {
            string nativeStackTrace = String.Empty;
            try
            {
                modMain.goConverted.mnuPopupPlaybackPauseClick();
            }
            catch (Exception ex) when( RegisterProjectError(ex) && modOTError.FilterNativeException(modOTError.GetExceptionPointers(), ref nativeStackTrace))
            {
                                modOTError.LogError(ex, Information.Err().Number, Information.Err().Description, ex.StackTrace + "\r\n\r\nNATIVE EXCEPTION INFO/STACK:\r\n" + nativeStackTrace, true);
                                ProjectData.ClearProjectError();
            }
        }

        /// <summary>
        /// Starts playback, with the same forwarding and error wrapper as the pause and stop
        /// handlers.
        /// </summary>
        public void mnuPopupPlaybackPlay_Click(System.Object eventSender, System.EventArgs eventArgs)
        {
            string nativeStackTrace = String.Empty;
            try
            {
                modMain.goConverted.mnuPopupPlaybackPlayClick();
            }
            catch (Exception ex) when( RegisterProjectError(ex) && modOTError.FilterNativeException(modOTError.GetExceptionPointers(), ref nativeStackTrace))
            {
                                modOTError.LogError(ex, Information.Err().Number, Information.Err().Description, ex.StackTrace + "\r\n\r\nNATIVE EXCEPTION INFO/STACK:\r\n" + nativeStackTrace, true);
                                ProjectData.ClearProjectError();
            }
        }

        /// <summary>
        /// Stops playback. A failure is logged and cleared from Err, and the click returns
        /// normally.
        /// </summary>
        public void mnuPopupPlaybackStop_Click(System.Object eventSender, System.EventArgs eventArgs)
        {
            string nativeStackTrace = String.Empty;
            try
            {
                modMain.goConverted.mnuPopupPlaybackStopClick();
            }
            catch (Exception ex) when( RegisterProjectError(ex) && modOTError.FilterNativeException(modOTError.GetExceptionPointers(), ref nativeStackTrace))
            {
                                modOTError.LogError(ex, Information.Err().Number, Information.Err().Description, ex.StackTrace + "\r\n\r\nNATIVE EXCEPTION INFO/STACK:\r\n" + nativeStackTrace, true);
                                ProjectData.ClearProjectError();
            }
        }
    }
}
