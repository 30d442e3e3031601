/*
 * Routes each click event on the main window to a method of the same name on the shared
 * modMain.goConverted object, and wraps every call in one error-logging pattern. Each handler
 * catches an exception only when two things happen in its filter: the exception is first recorded
 * as the Visual Basic project error, and then modOTError.FilterNativeException accepts it,
 * possibly filling in extra native stack text. A caught exception has its managed stack trace and
 * that native text joined and passed to modOTError.LogError, and then the project error is
 * cleared. Exceptions the filter declines pass on unchanged to whatever raised the event.
 */
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.ComponentModel;
using System.Diagnostics;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using DravoNo;
using VTCore100;
using VTUtility100;

namespace RalvaTro
{
    public partial class mdiMain : frmDirectX, mdiMain._mdiMain, INSMouseForm, IVTMDIMainUI, IVTEXE
    {
        /// <summary>
        /// Used only as the first half of each catch filter, where its side effect is what matters.
        /// It runs while the exception is still being dispatched, before the stack unwinds.
        /// ProjectData.SetProjectError loads the exception into the Visual Basic Err object, which
        /// is what lets Information.Err().Number and Description be read later inside the catch
        /// block.
        /// </summary>
        private static bool SetProjectErrorFilter(Exception excep)
        {
            ProjectData.SetProjectError(excep);
            // Always true, so the && in every filter goes on to evaluate FilterNativeException. If
            // this returned false, the right side would be skipped and no exception would ever be
            // caught by these handlers.
            return true;
        }

        /// <summary>
        /// Forwards the About click to goConverted.mnuHelpAboutClick. eventSender and eventArgs are
        /// accepted to fit the standard event handler signature but are not passed on. Every
        /// handler below repeats the same try, filter, log and clear shape, so a change to the
        /// error pattern has to be made in each one.
        /// </summary>
        public void mnuHelpAbout_Click(object eventSender, EventArgs eventArgs)
        {
            // Must start assigned because it is passed by ref to FilterNativeException, and C#
            // requires a ref argument to be definitely assigned. If the filter writes nothing, it
            // stays empty and the logged text simply ends after the native header.
            string nativeStackInfo = string.Empty;
            try
            {
                // Anything thrown here goes through the filter, including a NullReferenceException
                // if modMain.goConverted is null. The filter's calls run before the stack unwinds,
                // while the throw is still in progress, unlike code inside the catch block.
                modMain.goConverted.mnuHelpAboutClick();
            }
            catch (Exception excep) when (SetProjectErrorFilter(excep) && modOTError.FilterNativeException(modOTError.GetExceptionPointers(), ref nativeStackInfo))
            {
                // Err().Number and Err().Description come from the project error set in the
                // filter. The detail text is the managed trace, a blank line, the header, then the
                // native text. For example, a trace of "at A.B()" with empty native info becomes
                // "at A.B()", two line breaks, the header and one final line break. A null
                // StackTrace concatenates as an empty string rather than failing.
                modOTError.LogError(excep, Information.Err().Number, Information.Err().Description, excep.StackTrace + "\r\n\r\nNATIVE EXCEPTION INFO/STACK:\r\n" + nativeStackInfo, true);
                // Resets the Err object after logging, so later reads of Err do not see this error
                // as still pending. The handler then returns normally, so a caught error never
                // reaches the event's caller.
                ProjectData.ClearProjectError();
            }
        }

        /// <summary>
        /// Forwards to goConverted.mnuTestAllFullRunClick under the same filter as the About
        /// handler. Only exceptions that FilterNativeException accepts are logged; any others leave
        /// this handler and reach whatever raised the event.
        /// </summary>
        public void mnuTestAllFullRun_Click(object eventSender, EventArgs eventArgs)
        {
            string nativeStackInfo = string.Empty;
            try
            {
                modMain.goConverted.mnuTestAllFullRunClick();
            }
            catch (Exception excep) when (SetProjectErrorFilter(excep) && modOTError.FilterNativeException(modOTError.GetExceptionPointers(), ref nativeStackInfo))
            {
                modOTError.LogError(excep, Information.Err().Number, Information.Err().Description, excep.StackTrace + "\r\n\r\nNATIVE EXCEPTION INFO/STACK:\r\n" + nativeStackInfo, true);
                ProjectData.ClearProjectError();
            }
        }

        /// <summary>
        /// Short-run counterpart of the full-run handler. The two differ only in which goConverted
        /// method they call, so any difference in behaviour lies in that method.
        /// </summary>
        public void mnuTestAllShortRun_Click(object eventSender, EventArgs eventArgs)
        {
            string nativeStackInfo = string.Empty;
            try
            {
                modMain.goConverted.mnuTestAllShortRunClick();
            }
            catch (Exception excep) when (SetProjectErrorFilter(excep) && modOTError.FilterNativeException(modOTError.GetExceptionPointers(), ref nativeStackInfo))
            {
                modOTError.LogError(excep, Information.Err().Number, Information.Err().Description, excep.StackTrace + "\r\n\r\nNATIVE EXCEPTION INFO/STACK:\r\n" + nativeStackInfo, true);
                ProjectData.ClearProjectError();
            }
        }

        /// <summary>
        /// Forwards to goConverted.mnuTestAlertsClick. Because neither argument is read, the method
        /// is public and can also be called directly with null arguments.
        /// </summary>
        public void mnuTestAlerts_Click(object eventSender, EventArgs eventArgs)
        {
            string nativeStackInfo = string.Empty;
            try
            {
                modMain.goConverted.mnuTestAlertsClick();
            }
            catch (Exception excep) when (SetProjectErrorFilter(excep) && modOTError.FilterNativeException(modOTError.GetExceptionPointers(), ref nativeStackInfo))
            {
                modOTError.LogError(excep, Information.Err().Number, Information.Err().Description, excep.StackTrace + "\r\n\r\nNATIVE EXCEPTION INFO/STACK:\r\n" + nativeStackInfo, true);
                ProjectData.ClearProjectError();
            }
        }

        /// <summary>
        /// Forwards to goConverted.mnuTestChartBookClick. This handler returns nothing and reports
        /// a caught failure only through the entry written by modOTError.LogError.
        /// </summary>
        public void mnuTestChartBook_Click(object eventSender, EventArgs eventArgs)
        {
            string nativeStackInfo = string.Empty;
            try
            {
                modMain.goConverted.mnuTestChartBookClick();
            }
            catch (Exception excep) when (SetProjectErrorFilter(excep) && modOTError.FilterNativeException(modOTError.GetExceptionPointers(), ref nativeStackInfo))
            {
                modOTError.LogError(excep, Information.Err().Number, Information.Err().Description, excep.StackTrace + "\r\n\r\nNATIVE EXCEPTION INFO/STACK:\r\n" + nativeStackInfo, true);
                ProjectData.ClearProjectError();
            }
        }

        /// <summary>
        /// Forwards to goConverted.mnuTestChartingClick. nativeStackInfo is a fresh local on each
        /// call, so native text from an earlier failure never carries into this log entry.
        /// </summary>
        public void mnuTestCharting_Click(object eventSender, EventArgs eventArgs)
        {
            string nativeStackInfo = string.Empty;
            try
            {
                modMain.goConverted.mnuTestChartingClick();
            }
            catch (Exception excep) when (SetProjectErrorFilter(excep) && modOTError.FilterNativeException(modOTError.GetExceptionPointers(), ref nativeStackInfo))
            {
                modOTError.LogError(excep, Information.Err().Number, Information.Err().Description, excep.StackTrace + "\r\n\r\nNATIVE EXCEPTION INFO/STACK:\r\n" + nativeStackInfo, true);
                ProjectData.ClearProjectError();
            }
        }

        /// <summary>
        /// Forwards to goConverted.mnuTestDataFeedsClick. A caught exception is logged with the Err
        /// number that SetProjectError derived from it, not with a number chosen by this handler.
        /// </summary>
        public void mnuTestDataFeeds_Click(object eventSender, EventArgs eventArgs)
        {
            string nativeStackInfo = string.Empty;
            try
            {
                modMain.goConverted.mnuTestDataFeedsClick();
            }
            catch (Exception excep) when (SetProjectErrorFilter(excep) && modOTError.FilterNativeException(modOTError.GetExceptionPointers(), ref nativeStackInfo))
            {
                modOTError.LogError(excep, Information.Err().Number, Information.Err().Description, excep.StackTrace + "\r\n\r\nNATIVE EXCEPTION INFO/STACK:\r\n" + nativeStackInfo, true);
                ProjectData.ClearProjectError();
            }
        }

        /// <summary>
        /// Forwards to goConverted.mnuTestSizingClick. The final true passed to LogError is the
        /// same in every handler here, so all of them log through the same LogError mode.
        /// </summary>
        public void mnuTestSizing_Click(object eventSender, EventArgs eventArgs)
        {
            string nativeStackInfo = string.Empty;
            try
            {
                modMain.goConverted.mnuTestSizingClick();
            }
            catch (Exception excep) when (SetProjectErrorFilter(excep) && modOTError.FilterNativeException(modOTError.GetExceptionPointers(), ref nativeStackInfo))
            {
                modOTError.LogError(excep, Information.Err().Number, Information.Err().Description, excep.StackTrace + "\r\n\r\nNATIVE EXCEPTION INFO/STACK:\r\n" + nativeStackInfo, true);
                ProjectData.ClearProjectError();
            }
        }

        /// <summary>
        /// Forwards to goConverted.mnuTestSmokeClick. At most one exception per click is logged,
        /// because the catch block handles the single exception that escaped the call and then
        /// returns.
        /// </summary>
        public void mnuTestSmoke_Click(object eventSender, EventArgs eventArgs)
        {
            string nativeStackInfo = string.Empty;
            try
            {
                modMain.goConverted.mnuTestSmokeClick();
            }
            catch (Exception excep) when (SetProjectErrorFilter(excep) && modOTError.FilterNativeException(modOTError.GetExceptionPointers(), ref nativeStackInfo))
            {
                modOTError.LogError(excep, Information.Err().Number, Information.Err().Description, excep.StackTrace + "\r\n\r\nNATIVE EXCEPTION INFO/STACK:\r\n" + nativeStackInfo, true);
                ProjectData.ClearProjectError();
            }
        }

        /// <summary>
        /// Forwards to goConverted.mnuTestFullTestClick, which is a separate target from
        /// mnuTestAllFullRunClick even though both handlers share the same wrapper.
        /// </summary>
        public void mnuTestFullTest_Click(object eventSender, EventArgs eventArgs)
        {
            string nativeStackInfo = string.Empty;
            try
            {
                modMain.goConverted.mnuTestFullTestClick();
            }
            catch (Exception excep) when (SetProjectErrorFilter(excep) && modOTError.FilterNativeException(modOTError.GetExceptionPointers(), ref nativeStackInfo))
            {
                modOTError.LogError(excep, Information.Err().Number, Information.Err().Description, excep.StackTrace + "\r\n\r\nNATIVE EXCEPTION INFO/STACK:\r\n" + nativeStackInfo, true);
                ProjectData.ClearProjectError();
            }
        }

        /// <summary>
        /// Forwards to goConverted.mnuTestTBOsClick. The exception object is passed to LogError
        /// alongside the Err number and description, so both the managed and Visual Basic views of
        /// the error reach the log.
        /// </summary>
        public void mnuTestTBOs_Click(object eventSender, EventArgs eventArgs)
        {
            string nativeStackInfo = string.Empty;
            try
            {
                modMain.goConverted.mnuTestTBOsClick();
            }
            catch (Exception excep) when (SetProjectErrorFilter(excep) && modOTError.FilterNativeException(modOTError.GetExceptionPointers(), ref nativeStackInfo))
            {
                modOTError.LogError(excep, Information.Err().Number, Information.Err().Description, excep.StackTrace + "\r\n\r\nNATIVE EXCEPTION INFO/STACK:\r\n" + nativeStackInfo, true);
                ProjectData.ClearProjectError();
            }
        }

        /// <summary>
        /// Forwards to goConverted.mnuTestProfilesClick. If LogError itself throws, that exception
        /// leaves the catch block before ClearProjectError runs, so the project error stays set.
        /// </summary>
        public void mnuTestProfiles_Click(object eventSender, EventArgs eventArgs)
        {
            string nativeStackInfo = string.Empty;
            try
            {
                modMain.goConverted.mnuTestProfilesClick();
            }
            catch (Exception excep) when (SetProjectErrorFilter(excep) && modOTError.FilterNativeException(modOTError.GetExceptionPointers(), ref nativeStackInfo))
            {
                modOTError.LogError(excep, Information.Err().Number, Information.Err().Description, excep.StackTrace + "\r\n\r\nNATIVE EXCEPTION INFO/STACK:\r\n" + nativeStackInfo, true);
                ProjectData.ClearProjectError();
            }
        }

        /// <summary>
        /// Forwards to goConverted.mnuTestLocaleSetToInternationalClick. This class keeps no state
        /// of its own here, so whatever the click changes is done inside that call.
        /// </summary>
        public void mnuTestLocaleSetToInternational_Click(object eventSender, EventArgs eventArgs)
        {
            string nativeStackInfo = string.Empty;
            try
            {
                modMain.goConverted.mnuTestLocaleSetToInternationalClick();
            }
            catch (Exception excep) when (SetProjectErrorFilter(excep) && modOTError.FilterNativeException(modOTError.GetExceptionPointers(), ref nativeStackInfo))
            {
                modOTError.LogError(excep, Information.Err().Number, Information.Err().Description, excep.StackTrace + "\r\n\r\nNATIVE EXCEPTION INFO/STACK:\r\n" + nativeStackInfo, true);
                ProjectData.ClearProjectError();
            }
        }

        /// <summary>
        /// Forwards to goConverted.mnuTestLocaleResetToEnglishClick. It shares no field with the
        /// previous handler in this class, so any ordering between the two matters only to the
        /// goConverted methods.
        /// </summary>
        public void mnuTestLocaleResetToEnglish_Click(object eventSender, EventArgs eventArgs)
        {
            string nativeStackInfo = string.Empty;
            try
            {
                modMain.goConverted.mnuTestLocaleResetToEnglishClick();
            }
            catch (Exception excep) when (SetProjectErrorFilter(excep) && modOTError.FilterNativeException(modOTError.GetExceptionPointers(), ref nativeStackInfo))
            {
                modOTError.LogError(excep, Information.Err().Number, Information.Err().Description, excep.StackTrace + "\r\n\r\nNATIVE EXCEPTION INFO/STACK:\r\n" + nativeStackInfo, true);
                ProjectData.ClearProjectError();
            }
        }

        /// <summary>
        /// Forwards to goConverted.mnuTestEditListClick. The handler does not check goConverted
        /// before using it; a missing instance surfaces as an exception that goes through the same
        /// filter.
        /// </summary>
        public void mnuTestEditList_Click(object eventSender, EventArgs eventArgs)
        {
            string nativeStackInfo = string.Empty;
            try
            {
                modMain.goConverted.mnuTestEditListClick();
            }
            catch (Exception excep) when (SetProjectErrorFilter(excep) && modOTError.FilterNativeException(modOTError.GetExceptionPointers(), ref nativeStackInfo))
            {
                modOTError.LogError(excep, Information.Err().Number, Information.Err().Description, excep.StackTrace + "\r\n\r\nNATIVE EXCEPTION INFO/STACK:\r\n" + nativeStackInfo, true);
                ProjectData.ClearProjectError();
            }
        }

        /// <summary>
        /// Forwards to goConverted.mnuTestErrorHandlingSolvedClick. Like all the handlers below, it
        /// applies the same wrapper to whatever the test throws, whether the called method handles
        /// its own errors or not.
        /// </summary>
        public void mnuTestErrorHandlingSolved_Click(object eventSender, EventArgs eventArgs)
        {
            string nativeStackInfo = string.Empty;
            try
            {
                modMain.goConverted.mnuTestErrorHandlingSolvedClick();
            }
            catch (Exception excep) when (SetProjectErrorFilter(excep) && modOTError.FilterNativeException(modOTError.GetExceptionPointers(), ref nativeStackInfo))
            {
                modOTError.LogError(excep, Information.Err().Number, Information.Err().Description, excep.StackTrace + "\r\n\r\nNATIVE EXCEPTION INFO/STACK:\r\n" + nativeStackInfo, true);
                ProjectData.ClearProjectError();
            }
        }

        /// <summary>
        /// Forwards to goConverted.mnuTestErrorHandlingUnsolvedClick. An exception escaping that
        /// call is logged here only if FilterNativeException returns true for it.
        /// </summary>
        public void mnuTestErrorHandlingUnsolved_Click(object eventSender, EventArgs eventArgs)
        {
            string nativeStackInfo = string.Empty;
            try
            {
                modMain.goConverted.mnuTestErrorHandlingUnsolvedClick();
            }
            catch (Exception excep) when (SetProjectErrorFilter(excep) && modOTError.FilterNativeException(modOTError.GetExceptionPointers(), ref nativeStackInfo))
            {
                // Same message format as the other handlers. The native section header is added
                // even when nativeStackInfo is empty, so every entry from these handlers carries
                // it.
                modOTError.LogError(excep, Information.Err().Number, Information.Err().Description, excep.StackTrace + "\r\n\r\nNATIVE EXCEPTION INFO/STACK:\r\n" + nativeStackInfo, true);
                ProjectData.ClearProjectError();
            }
        }

        /// <summary>
        /// Forwards to goConverted.mnuTestErrorHandlingExchangeMgrSolvedClick. The filter order is
        /// fixed: SetProjectError must run before FilterNativeException so that Err already holds
        /// this exception when the catch block reads it.
        /// </summary>
        public void mnuTestErrorHandlingExchangeMgrSolved_Click(object eventSender, EventArgs eventArgs)
        {
            string nativeStackInfo = string.Empty;
            try
            {
                modMain.goConverted.mnuTestErrorHandlingExchangeMgrSolvedClick();
            }
            catch (Exception excep) when (SetProjectErrorFilter(excep) && modOTError.FilterNativeException(modOTError.GetExceptionPointers(), ref nativeStackInfo))
            {
                modOTError.LogError(excep, Information.Err().Number, Information.Err().Description, excep.StackTrace + "\r\n\r\nNATIVE EXCEPTION INFO/STACK:\r\n" + nativeStackInfo, true);
                ProjectData.ClearProjectError();
            }
        }

        /// <summary>
        /// Forwards to goConverted.mnuTestErrorHandlingExchangeMgrUnSolvedClick. The capital S in
        /// UnSolved must stay in step with the goConverted member's name, since the call is
        /// resolved by that exact spelling.
        /// </summary>
        public void mnuTestErrorHandlingExchangeMgrUnSolved_Click(object eventSender, EventArgs eventArgs)
        {
            string nativeStackInfo = string.Empty;
            try
            {
                modMain.goConverted.mnuTestErrorHandlingExchangeMgrUnSolvedClick();
            }
            catch (Exception excep) when (SetProjectErrorFilter(excep) && modOTError.FilterNativeException(modOTError.GetExceptionPointers(), ref nativeStackInfo))
            {
                modOTError.LogError(excep, Information.Err().Number, Information.Err().Description, excep.StackTrace + "\r\n\r\nNATIVE EXCEPTION INFO/STACK:\r\n" + nativeStackInfo, true);
                ProjectData.ClearProjectError();
            }
        }

        /// <summary>
        /// Forwards to goConverted.mnuTestErrorHandlingGraphsSolvedClick. No cleanup runs on
        /// success, because Err is touched only when an exception enters the filter.
        /// </summary>
        public void mnuTestErrorHandlingGraphsSolved_Click(object eventSender, EventArgs eventArgs)
        {
            string nativeStackInfo = string.Empty;
            try
            {
                modMain.goConverted.mnuTestErrorHandlingGraphsSolvedClick();
            }
            catch (Exception excep) when (SetProjectErrorFilter(excep) && modOTError.FilterNativeException(modOTError.GetExceptionPointers(), ref nativeStackInfo))
            {
                modOTError.LogError(excep, Information.Err().Number, Information.Err().Description, excep.StackTrace + "\r\n\r\nNATIVE EXCEPTION INFO/STACK:\r\n" + nativeStackInfo, true);
                ProjectData.ClearProjectError();
            }
        }

        /// <summary>
        /// Forwards to goConverted.mnuTestErrorHandlingGraphsUnsolvedClick. If the filter declines
        /// an exception, the project error set by SetProjectErrorFilter is not cleared by this
        /// handler.
        /// </summary>
        public void mnuTestErrorHandlingGraphsUnsolved_Click(object eventSender, EventArgs eventArgs)
        {
            string nativeStackInfo = string.Empty;
            try
            {
                modMain.goConverted.mnuTestErrorHandlingGraphsUnsolvedClick();
            }
            catch (Exception excep) when (SetProjectErrorFilter(excep) && modOTError.FilterNativeException(modOTError.GetExceptionPointers(), ref nativeStackInfo))
            {
                modOTError.LogError(excep, Information.Err().Number, Information.Err().Description, excep.StackTrace + "\r\n\r\nNATIVE EXCEPTION INFO/STACK:\r\n" + nativeStackInfo, true);
                ProjectData.ClearProjectError();
            }
        }

        /// <summary>
        /// Forwards to goConverted.mnuTestErrorHandlingIndicatorSolvedClick. Exceptions of every
        /// type are candidates here, because the catch clause names the base Exception type and
        /// leaves the choice to the filter.
        /// </summary>
        public void mnuTestErrorHandlingIndicatorSolved_Click(object eventSender, EventArgs eventArgs)
        {
            string nativeStackInfo = string.Empty;
            try
            {
                modMain.goConverted.mnuTestErrorHandlingIndicatorSolvedClick();
            }
            catch (Exception excep) when (SetProjectErrorFilter(excep) && modOTError.FilterNativeException(modOTError.GetExceptionPointers(), ref nativeStackInfo))
            {
                modOTError.LogError(excep, Information.Err().Number, Information.Err().Description, excep.StackTrace + "\r\n\r\nNATIVE EXCEPTION INFO/STACK:\r\n" + nativeStackInfo, true);
                ProjectData.ClearProjectError();
            }
        }

        /// <summary>
        /// Forwards to goConverted.mnuTestErrorHandlingIndicatorUnsolvedClick. Err is read twice in
        /// the catch block, and both reads return the values set by SetProjectError until
        /// ClearProjectError runs.
        /// </summary>
        public void mnuTestErrorHandlingIndicatorUnsolved_Click(object eventSender, EventArgs eventArgs)
        {
            string nativeStackInfo = string.Empty;
            try
            {
                modMain.goConverted.mnuTestErrorHandlingIndicatorUnsolvedClick();
            }
            catch (Exception excep) when (SetProjectErrorFilter(excep) && modOTError.FilterNativeException(modOTError.GetExceptionPointers(), ref nativeStackInfo))
            {
                modOTError.LogError(excep, Information.Err().Number, Information.Err().Description, excep.StackTrace + "\r\n\r\nNATIVE EXCEPTION INFO/STACK:\r\n" + nativeStackInfo, true);
                ProjectData.ClearProjectError();
            }
        }

        /// <summary>
        /// Forwards to goConverted.mnuTestErrorHandlingMeasureSolvedClick. The logged trace covers
        /// the managed frames from the throw point up to this handler, because the exception is
        /// caught here.
        /// </summary>
        public void mnuTestErrorHandlingMeasureSolved_Click(object eventSender, EventArgs eventArgs)
        {
            string nativeStackInfo = string.Empty;
            try
            {
                modMain.goConverted.mnuTestErrorHandlingMeasureSolvedClick();
            }
            catch (Exception excep) when (SetProjectErrorFilter(excep) && modOTError.FilterNativeException(modOTError.GetExceptionPointers(), ref nativeStackInfo))
            {
                modOTError.LogError(excep, Information.Err().Number, Information.Err().Description, excep.StackTrace + "\r\n\r\nNATIVE EXCEPTION INFO/STACK:\r\n" + nativeStackInfo, true);
                ProjectData.ClearProjectError();
            }
        }

        /// <summary>
        /// Forwards to goConverted.mnuTestErrorHandlingMeasureUnsolvedClick. Its wrapper matches
        /// the Solved variant exactly, so the two differ only in the target method.
        /// </summary>
        public void mnuTestErrorHandlingMeasureUnsolved_Click(object eventSender, EventArgs eventArgs)
        {
            string nativeStackInfo = string.Empty;
            try
            {
                modMain.goConverted.mnuTestErrorHandlingMeasureUnsolvedClick();
            }
            catch (Exception excep) when (SetProjectErrorFilter(excep) && modOTError.FilterNativeException(modOTError.GetExceptionPointers(), ref nativeStackInfo))
            {
                modOTError.LogError(excep, Information.Err().Number, Information.Err().Description, excep.StackTrace + "\r\n\r\nNATIVE EXCEPTION INFO/STACK:\r\n" + nativeStackInfo, true);
                ProjectData.ClearProjectError();
            }
        }

        /// <summary>
        /// Forwards to goConverted.mnuTestErrorHandlingLoadSaveSolvedClick. Any exception thrown
        /// from inside the filter expression is swallowed by the runtime and treated as a false
        /// result, so it is not caught here.
        /// </summary>
        public void mnuTestErrorHandlingLoadSaveSolved_Click(object eventSender, EventArgs eventArgs)
        {
            string nativeStackInfo = string.Empty;
            try
            {
                modMain.goConverted.mnuTestErrorHandlingLoadSaveSolvedClick();
            }
            catch (Exception excep) when (SetProjectErrorFilter(excep) && modOTError.FilterNativeException(modOTError.GetExceptionPointers(), ref nativeStackInfo))
            {
                modOTError.LogError(excep, Information.Err().Number, Information.Err().Description, excep.StackTrace + "\r\n\r\nNATIVE EXCEPTION INFO/STACK:\r\n" + nativeStackInfo, true);
                ProjectData.ClearProjectError();
            }
        }

        /// <summary>
        /// Forwards to goConverted.mnuTestErrorHandlingLoadSaveUnsolvedClick, with the same
        /// argument order to LogError: exception, number, description, combined trace and flag.
        /// </summary>
        public void mnuTestErrorHandlingLoadSaveUnsolved_Click(object eventSender, EventArgs eventArgs)
        {
            string nativeStackInfo = string.Empty;
            try
            {
                modMain.goConverted.mnuTestErrorHandlingLoadSaveUnsolvedClick();
            }
            catch (Exception excep) when (SetProjectErrorFilter(excep) && modOTError.FilterNativeException(modOTError.GetExceptionPointers(), ref nativeStackInfo))
            {
                modOTError.LogError(excep, Information.Err().Number, Information.Err().Description, excep.StackTrace + "\r\n\r\nNATIVE EXCEPTION INFO/STACK:\r\n" + nativeStackInfo, true);
                ProjectData.ClearProjectError();
            }
        }

        /// <summary>
        /// Forwards to goConverted.mnuTestErrorHandlingControlsSolvedClick. Nothing from eventArgs
        /// reaches the target, so the sender of the click has no effect on the test that runs.
        /// </summary>
        public void mnuTestErrorHandlingControlsSolved_Click(object eventSender, EventArgs eventArgs)
        {
            string nativeStackInfo = string.Empty;
            try
            {
                modMain.goConverted.mnuTestErrorHandlingControlsSolvedClick();
            }
            catch (Exception excep) when (SetProjectErrorFilter(excep) && modOTError.FilterNativeException(modOTError.GetExceptionPointers(), ref nativeStackInfo))
            {
                modOTError.LogError(excep, Information.Err().Number, Information.Err().Description, excep.StackTrace + "\r\n\r\nNATIVE EXCEPTION INFO/STACK:\r\n" + nativeStackInfo, true);
                ProjectData.ClearProjectError();
            }
        }

        /// <summary>
        /// Forwards to goConverted.mnuTestErrorHandlingControlsUnsolvedClick. A caught exception
        /// ends the handler after ClearProjectError, and nothing is retried.
        /// </summary>
        public void mnuTestErrorHandlingControlsUnsolved_Click(object eventSender, EventArgs eventArgs)
        {
            string nativeStackInfo = string.Empty;
            try
            {
                modMain.goConverted.mnuTestErrorHandlingControlsUnsolvedClick();
            }
            catch (Exception excep) when (SetProjectErrorFilter(excep) && modOTError.FilterNativeException(modOTError.GetExceptionPointers(), ref nativeStackInfo))
            {
                modOTError.LogError(excep, Information.Err().Number, Information.Err().Description, excep.StackTrace + "\r\n\r\nNATIVE EXCEPTION INFO/STACK:\r\n" + nativeStackInfo, true);
                ProjectData.ClearProjectError();
            }
        }

        /// <summary>
        /// Forwards to goConverted.mnuTestErrorHandlingReportingEngineSolvedClick. The string
        /// passed to LogError is built only after the exception is caught, so a successful call
        /// does no string work.
        /// </summary>
        public void mnuTestErrorHandlingReportingEngineSolved_Click(object eventSender, EventArgs eventArgs)
        {
            string nativeStackInfo = string.Empty;
            try
            {
                modMain.goConverted.mnuTestErrorHandlingReportingEngineSolvedClick();
            }
            catch (Exception excep) when (SetProjectErrorFilter(excep) && modOTError.FilterNativeException(modOTError.GetExceptionPointers(), ref nativeStackInfo))
            {
                modOTError.LogError(excep, Information.Err().Number, Information.Err().Description, excep.StackTrace + "\r\n\r\nNATIVE EXCEPTION INFO/STACK:\r\n" + nativeStackInfo, true);
                ProjectData.ClearProjectError();
            }
        }

        /// <summary>
        /// Forwards to goConverted.mnuTestErrorHandlingReportingEngineUnsolvedClick. It completes
        /// the Solved and Unsolved pairs, each pair sharing one wrapper and differing only in the
        /// called method.
        /// </summary>
        public void mnuTestErrorHandlingReportingEngineUnsolved_Click(object eventSender, EventArgs eventArgs)
        {
            string nativeStackInfo = string.Empty;
            try
            {
                modMain.goConverted.mnuTestErrorHandlingReportingEngineUnsolvedClick();
            }
            catch (Exception excep) when (SetProjectErrorFilter(excep) && modOTError.FilterNativeException(modOTError.GetExceptionPointers(), ref nativeStackInfo))
            {
                modOTError.LogError(excep, Information.Err().Number, Information.Err().Description, excep.StackTrace + "\r\n\r\nNATIVE EXCEPTION INFO/STACK:\r\n" + nativeStackInfo, true);
                ProjectData.ClearProjectError();
            }
        }

        /// <summary>
        /// Forwards to goConverted.mnuTestExchangeInfoClick. The Err values logged are read before
        /// ClearProjectError, and reversing those two steps would log cleared values instead.
        /// </summary>
        public void mnuTestExchangeInfo_Click(object eventSender, EventArgs eventArgs)
        {
            string nativeStackInfo = string.Empty;
            try
            {
                modMain.goConverted.mnuTestExchangeInfoClick();
            }
            catch (Exception excep) when (SetProjectErrorFilter(excep) && modOTError.FilterNativeException(modOTError.GetExceptionPointers(), ref nativeStackInfo))
            {
                modOTError.LogError(excep, Information.Err().Number, Information.Err().Description, excep.StackTrace + "\r\n\r\nNATIVE EXCEPTION INFO/STACK:\r\n" + nativeStackInfo, true);
                ProjectData.ClearProjectError();
            }
        }

        /// <summary>
        /// Forwards to goConverted.mnuTestFileMenusClick. It is the last handler in the class, and
        /// any new handler added after it should copy the same filter and log-then-clear order.
        /// </summary>
        public void mnuTestFileMenus_Click(object eventSender, EventArgs eventArgs)
        {
            string nativeStackInfo = string.Empty;
            try
            {
                modMain.goConverted.mnuTestFileMenusClick();
            }
            catch (Exception excep) when (SetProjectErrorFilter(excep) && modOTError.FilterNativeException(modOTError.GetExceptionPointers(), ref nativeStackInfo))
            {
                modOTError.LogError(excep, Information.Err().Number, Information.Err().Description, excep.StackTrace + "\r\n\r\nNATIVE EXCEPTION INFO/STACK:\r\n" + nativeStackInfo, true);
                ProjectData.ClearProjectError();
            }
        }
    }
}
