/*
 * Exposes the form's context-menu strips and their menu items as properties whose setters keep
 * this form's Click or Opening handlers attached to whichever control is currently stored. Each
 * wired setter follows the same steps. It builds a delegate for the matching handler, removes that
 * delegate from the control already stored, stores the new value, then adds the delegate to it.
 * Replacing or clearing a control therefore moves the subscription instead of duplicating it.
 * Separators and a few strips and entries only store the value. The setters take the instance
 * lock, so assignments on one form run one at a time, while the getters read their backing fields
 * without locking.
 */
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using Microsoft.VisualBasic.Devices;
using System;
using System.ComponentModel;
using System.Diagnostics;
using System.Runtime.CompilerServices;
using System.Windows.Forms;
using DravoNo;
using VTCore100;
using VTProcess100;
using VTUtility100;

namespace RalvaTro
{
    public partial class frmDirectX : frmBase, frmDirectX._frmDirectX, IVTMDIMainUIPopup
    {
        /// <summary>
        /// Playback strip. Its Opening event is hooked rather than a Click, so the handler runs
        /// each time the strip is about to be shown. Because Opening uses CancelEventArgs, the
        /// handler may set Cancel to keep the strip from appearing.
        /// </summary>
        public virtual ContextMenuStrip mnuPopupPlayback
        {
            // The getter takes no lock, so a read that overlaps an assignment returns either the
            // old strip or the new one, never a partial state, since it is a single reference
            // read.
            [DebuggerNonUserCode]
            get
            {
                return _mnuPopupPlayback;
            }
            // For an instance member, MethodImplOptions.Synchronized locks on this form object.
            // Every setter in the class therefore serialises against every other setter on the
            // same form, not just against itself.
            [DebuggerNonUserCode]
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                // A new delegate bound to the same target and method compares equal to the one
                // added on an earlier assignment. That equality is why the removal on the next
                // line can find and detach the earlier subscription without keeping the original
                // delegate instance.
                CancelEventHandler obj = new CancelEventHandler(mnuPopupPlayback_Opening);
                // Detaching before the swap matters. Without it, an old strip replaced here would
                // keep calling the handler on this form. The null check covers the first
                // assignment, when nothing is stored yet.
                if (_mnuPopupPlayback != null) _mnuPopupPlayback.Opening -= obj;
                _mnuPopupPlayback = value;
                // Assigning null ends here with the field null and no strip subscribed. Assigning
                // the same strip again removes the handler and then re-adds it, leaving exactly
                // one subscription rather than two.
                if (_mnuPopupPlayback != null) _mnuPopupPlayback.Opening += obj;
            }
        }

        /// <summary>
        /// Play entry. The same detach, store and attach order applies here to the Click event.
        /// </summary>
        public virtual ToolStripMenuItem mnuPopupPlaybackPlay
        {
            [DebuggerNonUserCode]
            get
            {
                return _mnuPopupPlaybackPlay;
            }
            [DebuggerNonUserCode]
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                // Worked case: set item A, then item B. A loses this handler and B gains it, so
                // clicking A afterwards no longer reaches this form. Setting A twice leaves A with
                // one handler, because the second call removes before it adds.
                var obj = new EventHandler(mnuPopupPlaybackPlay_Click);
                if (_mnuPopupPlaybackPlay != null) _mnuPopupPlaybackPlay.Click -= obj;
                _mnuPopupPlaybackPlay = value;
                if (_mnuPopupPlaybackPlay != null) _mnuPopupPlaybackPlay.Click += obj;
            }
        }

        /// <summary>
        /// Pause entry, wired to its own Click handler. It never shares the Play or Stop delegate,
        /// so swapping one item leaves the others' subscriptions untouched.
        /// </summary>
        public virtual ToolStripMenuItem mnuPopupPlaybackPause
        {
            [DebuggerNonUserCode]
            get
            {
                return _mnuPopupPlaybackPause;
            }
            [DebuggerNonUserCode]
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                // Each setter makes its delegate locally and keeps no copy. Removal depends on
                // delegate equality, not on identity with the delegate created earlier.
                var obj = new EventHandler(mnuPopupPlaybackPause_Click);
                if (_mnuPopupPlaybackPause != null) _mnuPopupPlaybackPause.Click -= obj;
                _mnuPopupPlaybackPause = value;
                if (_mnuPopupPlaybackPause != null) _mnuPopupPlaybackPause.Click += obj;
            }
        }

        /// <summary>
        /// Stop entry, kept on the same pattern so that replacing it at run time cannot leave two
        /// Stop handlers firing for a single click.
        /// </summary>
        public virtual ToolStripMenuItem mnuPopupPlaybackStop
        {
            [DebuggerNonUserCode]
            get
            {
                return _mnuPopupPlaybackStop;
            }
            [DebuggerNonUserCode]
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                var obj = new EventHandler(mnuPopupPlaybackStop_Click);
                if (_mnuPopupPlaybackStop != null) _mnuPopupPlaybackStop.Click -= obj;
                _mnuPopupPlaybackStop = value;
                if (_mnuPopupPlaybackStop != null) _mnuPopupPlaybackStop.Click += obj;
            }
        }

        /// <summary>
        /// Separators raise no action handled by this form, so the setter only stores the
        /// reference. It still runs under the instance lock like the wired setters.
        /// </summary>
        public virtual ToolStripSeparator mnuPopupPlaybackSeparator
        {
            [DebuggerNonUserCode]
            get
            {
                return _mnuPopupPlaybackSeparator;
            }
            [DebuggerNonUserCode]
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _mnuPopupPlaybackSeparator = value;
            }
        }

        /// <summary>
        /// Properties entry of the playback strip. Its Click goes to
        /// mnuPopupPlaybackProperties_Click through the obj2 delegate built below.
        /// </summary>
        public virtual ToolStripMenuItem mnuPopupPlaybackProperties
        {
            [DebuggerNonUserCode]
            get
            {
                return _mnuPopupPlaybackProperties;
            }
            [DebuggerNonUserCode]
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                var obj2 = new EventHandler(mnuPopupPlaybackProperties_Click);
                if (_mnuPopupPlaybackProperties != null) _mnuPopupPlaybackProperties.Click -= obj2;
                _mnuPopupPlaybackProperties = value;
                if (_mnuPopupPlaybackProperties != null) _mnuPopupPlaybackProperties.Click += obj2;
            }
        }

        /// <summary>
        /// Bookmarks entry. Storing null here detaches its Click handler and leaves the getter
        /// returning null, so callers that read this property must allow for null.
        /// </summary>
        public virtual ToolStripMenuItem mnuPopupPlaybackBookmarks
        {
            [DebuggerNonUserCode]
            get
            {
                return _mnuPopupPlaybackBookmarks;
            }
            [DebuggerNonUserCode]
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                var obj = new EventHandler(mnuPopupPlaybackBookmarks_Click);
                if (_mnuPopupPlaybackBookmarks != null) _mnuPopupPlaybackBookmarks.Click -= obj;
                _mnuPopupPlaybackBookmarks = value;
                if (_mnuPopupPlaybackBookmarks != null) _mnuPopupPlaybackBookmarks.Click += obj;
            }
        }

        /// <summary>
        /// Second playback separator. It is stored only, with nothing subscribed or unsubscribed.
        /// </summary>
        public virtual ToolStripSeparator mnuPopupPlaybackSeparator2
        {
            [DebuggerNonUserCode]
            get
            {
                return _mnuPopupPlaybackSeparator2;
            }
            [DebuggerNonUserCode]
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _mnuPopupPlaybackSeparator2 = value;
            }
        }

        /// <summary>
        /// Entry named Labmode, named as it stands. Its Click goes to
        /// mnuPopupPlaybackLabmode_Click, attached only while the item is stored here.
        /// </summary>
        public virtual ToolStripMenuItem mnuPopupPlaybackLabmode
        {
            [DebuggerNonUserCode]
            get
            {
                return _mnuPopupPlaybackLabmode;
            }
            [DebuggerNonUserCode]
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                var obj3 = new EventHandler(mnuPopupPlaybackLabmode_Click);
                if (_mnuPopupPlaybackLabmode != null) _mnuPopupPlaybackLabmode.Click -= obj3;
                _mnuPopupPlaybackLabmode = value;
                if (_mnuPopupPlaybackLabmode != null) _mnuPopupPlaybackLabmode.Click += obj3;
            }
        }

        /// <summary>
        /// Leading-indicator strip. Unlike the playback strip, no Opening handler is attached, so
        /// nothing on this form can cancel or adjust the strip as it opens through this property.
        /// </summary>
        public virtual ContextMenuStrip mnuPopupLeadingIndicator
        {
            [DebuggerNonUserCode]
            get
            {
                return _mnuPopupLeadingIndicator;
            }
            [DebuggerNonUserCode]
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _mnuPopupLeadingIndicator = value;
            }
        }

        /// <summary>
        /// Enable entry of the leading-indicator strip. It is wired through the obj10 delegate, and
        /// the handler follows whichever item is currently stored.
        /// </summary>
        public virtual ToolStripMenuItem mnuPopupLeadingIndicatorEnable
        {
            [DebuggerNonUserCode]
            get
            {
                return _mnuPopupLeadingIndicatorEnable;
            }
            [DebuggerNonUserCode]
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                var obj10 = new EventHandler(mnuPopupLeadingIndicatorEnable_Click);
                if (_mnuPopupLeadingIndicatorEnable != null) _mnuPopupLeadingIndicatorEnable.Click -= obj10;
                _mnuPopupLeadingIndicatorEnable = value;
                if (_mnuPopupLeadingIndicatorEnable != null) _mnuPopupLeadingIndicatorEnable.Click += obj10;
            }
        }

        /// <summary>
        /// Silence entry. Same detach-then-attach order, so a replaced item stops calling
        /// mnuPopupLeadingIndicatorSilence_Click as soon as the new one is set.
        /// </summary>
        public virtual ToolStripMenuItem mnuPopupLeadingIndicatorSilence
        {
            [DebuggerNonUserCode]
            get
            {
                return _mnuPopupLeadingIndicatorSilence;
            }
            [DebuggerNonUserCode]
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                var obj11 = new EventHandler(mnuPopupLeadingIndicatorSilence_Click);
                if (_mnuPopupLeadingIndicatorSilence != null) _mnuPopupLeadingIndicatorSilence.Click -= obj11;
                _mnuPopupLeadingIndicatorSilence = value;
                if (_mnuPopupLeadingIndicatorSilence != null) _mnuPopupLeadingIndicatorSilence.Click += obj11;
            }
        }

        /// <summary>
        /// First leading-indicator separator, stored without any event wiring.
        /// </summary>
        public virtual ToolStripSeparator mnuPopupLeadingIndicatorSeparator1
        {
            [DebuggerNonUserCode]
            get
            {
                return _mnuPopupLeadingIndicatorSeparator1;
            }
            [DebuggerNonUserCode]
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _mnuPopupLeadingIndicatorSeparator1 = value;
            }
        }

        /// <summary>
        /// Declared internal rather than public, so only code in this assembly can read or replace
        /// this item. It stays virtual, so a derived form in the assembly can override the
        /// accessors.
        /// </summary>
        internal virtual ToolStripMenuItem mnuPopupLeadingIndicatorEnableAll
        {
            [DebuggerNonUserCode]
            get
            {
                return _mnuPopupLeadingIndicatorEnableAll;
            }
            [DebuggerNonUserCode]
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                // If a derived form overrides this property without calling the base setter, this
                // Click wiring does not happen for the item it stores.
                var obj14 = new EventHandler(mnuPopupLeadingIndicatorEnableAll_Click);
                if (_mnuPopupLeadingIndicatorEnableAll != null) _mnuPopupLeadingIndicatorEnableAll.Click -= obj14;
                _mnuPopupLeadingIndicatorEnableAll = value;
                if (_mnuPopupLeadingIndicatorEnableAll != null) _mnuPopupLeadingIndicatorEnableAll.Click += obj14;
            }
        }

        /// <summary>
        /// Silence-all entry, also internal. Its Click moves to
        /// mnuPopupLeadingIndicatorSilenceAll_Click on each assignment, under the same lock as the
        /// other setters.
        /// </summary>
        internal virtual ToolStripMenuItem mnuPopupLeadingIndicatorSilenceAll
        {
            [DebuggerNonUserCode]
            get
            {
                return _mnuPopupLeadingIndicatorSilenceAll;
            }
            [DebuggerNonUserCode]
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                var obj15 = new EventHandler(mnuPopupLeadingIndicatorSilenceAll_Click);
                if (_mnuPopupLeadingIndicatorSilenceAll != null) _mnuPopupLeadingIndicatorSilenceAll.Click -= obj15;
                _mnuPopupLeadingIndicatorSilenceAll = value;
                if (_mnuPopupLeadingIndicatorSilenceAll != null) _mnuPopupLeadingIndicatorSilenceAll.Click += obj15;
            }
        }

        /// <summary>
        /// Internal separator, stored only. Its numbering follows its name, not its position in the
        /// strip.
        /// </summary>
        internal virtual ToolStripSeparator mnuPopupLeadingIndicatorSeparator3
        {
            [DebuggerNonUserCode]
            get
            {
                return _mnuPopupLeadingIndicatorSeparator3;
            }
            [DebuggerNonUserCode]
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _mnuPopupLeadingIndicatorSeparator3 = value;
            }
        }

        /// <summary>
        /// Properties entry of the leading-indicator strip, wired to its own handler and separate
        /// from the playback Properties entry.
        /// </summary>
        public virtual ToolStripMenuItem mnuPopupLeadingIndicatorProperties
        {
            [DebuggerNonUserCode]
            get
            {
                return _mnuPopupLeadingIndicatorProperties;
            }
            [DebuggerNonUserCode]
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                var obj16 = new EventHandler(mnuPopupLeadingIndicatorProperties_Click);
                if (_mnuPopupLeadingIndicatorProperties != null) _mnuPopupLeadingIndicatorProperties.Click -= obj16;
                _mnuPopupLeadingIndicatorProperties = value;
                if (_mnuPopupLeadingIndicatorProperties != null) _mnuPopupLeadingIndicatorProperties.Click += obj16;
            }
        }

        /// <summary>
        /// Second leading-indicator separator, stored with no handler.
        /// </summary>
        public virtual ToolStripSeparator mnuPopupLeadingIndicatorSeparator2
        {
            [DebuggerNonUserCode]
            get
            {
                return _mnuPopupLeadingIndicatorSeparator2;
            }
            [DebuggerNonUserCode]
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _mnuPopupLeadingIndicatorSeparator2 = value;
            }
        }

        /// <summary>
        /// New-clock entry. The obj17 delegate carries its Click to
        /// mnuPopupLeadingIndicatorNewClock_Click.
        /// </summary>
        public virtual ToolStripMenuItem mnuPopupLeadingIndicatorNewClock
        {
            [DebuggerNonUserCode]
            get
            {
                return _mnuPopupLeadingIndicatorNewClock;
            }
            [DebuggerNonUserCode]
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                var obj17 = new EventHandler(mnuPopupLeadingIndicatorNewClock_Click);
                if (_mnuPopupLeadingIndicatorNewClock != null) _mnuPopupLeadingIndicatorNewClock.Click -= obj17;
                _mnuPopupLeadingIndicatorNewClock = value;
                if (_mnuPopupLeadingIndicatorNewClock != null) _mnuPopupLeadingIndicatorNewClock.Click += obj17;
            }
        }

        /// <summary>
        /// No Click handler is attached in this setter, so replacing this entry moves no
        /// subscription. Any items it holds are reached through their own properties.
        /// </summary>
        public virtual ToolStripMenuItem mnuPopupLeadingIndicatorAddClocks
        {
            [DebuggerNonUserCode]
            get
            {
                return _mnuPopupLeadingIndicatorAddClocks;
            }
            [DebuggerNonUserCode]
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _mnuPopupLeadingIndicatorAddClocks = value;
            }
        }

        /// <summary>
        /// Also stored without wiring. Clicking the stored item calls nothing that this setter set
        /// up.
        /// </summary>
        public virtual ToolStripMenuItem mnuPopupLeadingIndicatorAddClock0
        {
            [DebuggerNonUserCode]
            get
            {
                return _mnuPopupLeadingIndicatorAddClock0;
            }
            [DebuggerNonUserCode]
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _mnuPopupLeadingIndicatorAddClock0 = value;
            }
        }

        /// <summary>
        /// Remove-clock entry. Like the other wired entries, assigning null detaches its handler
        /// and leaves the field null.
        /// </summary>
        public virtual ToolStripMenuItem mnuPopupLeadingIndicatorRemoveClock
        {
            [DebuggerNonUserCode]
            get
            {
                return _mnuPopupLeadingIndicatorRemoveClock;
            }
            [DebuggerNonUserCode]
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                var obj18 = new EventHandler(mnuPopupLeadingIndicatorRemoveClock_Click);
                if (_mnuPopupLeadingIndicatorRemoveClock != null) _mnuPopupLeadingIndicatorRemoveClock.Click -= obj18;
                _mnuPopupLeadingIndicatorRemoveClock = value;
                if (_mnuPopupLeadingIndicatorRemoveClock != null) _mnuPopupLeadingIndicatorRemoveClock.Click += obj18;
            }
        }

        /// <summary>
        /// Enable entry for the geometry server, with its own handler, kept apart from the Disable
        /// entry below so that each item carries only one subscription.
        /// </summary>
        public virtual ToolStripMenuItem mnuPopupLeadingIndicatorEnableGeometryServer
        {
            [DebuggerNonUserCode]
            get
            {
                return _mnuPopupLeadingIndicatorEnableGeometryServer;
            }
            [DebuggerNonUserCode]
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                var obj19 = new EventHandler(mnuPopupLeadingIndicatorEnableGeometryServer_Click);
                if (_mnuPopupLeadingIndicatorEnableGeometryServer != null) _mnuPopupLeadingIndicatorEnableGeometryServer.Click -= obj19;
                _mnuPopupLeadingIndicatorEnableGeometryServer = value;
                if (_mnuPopupLeadingIndicatorEnableGeometryServer != null) _mnuPopupLeadingIndicatorEnableGeometryServer.Click += obj19;
            }
        }

        /// <summary>
        /// Disable entry for the geometry server. Replacing it leaves the Enable entry's
        /// subscription as it was.
        /// </summary>
        public virtual ToolStripMenuItem mnuPopupLeadingIndicatorDisableGeometryServer
        {
            [DebuggerNonUserCode]
            get
            {
                return _mnuPopupLeadingIndicatorDisableGeometryServer;
            }
            [DebuggerNonUserCode]
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                var obj20 = new EventHandler(mnuPopupLeadingIndicatorDisableGeometryServer_Click);
                if (_mnuPopupLeadingIndicatorDisableGeometryServer != null) _mnuPopupLeadingIndicatorDisableGeometryServer.Click -= obj20;
                _mnuPopupLeadingIndicatorDisableGeometryServer = value;
                if (_mnuPopupLeadingIndicatorDisableGeometryServer != null) _mnuPopupLeadingIndicatorDisableGeometryServer.Click += obj20;
            }
        }

        /// <summary>
        /// Transform-multiplier strip. Like the playback strip, it hooks Opening through a
        /// CancelEventHandler, so its handler runs before display and may cancel the opening.
        /// </summary>
        public virtual ContextMenuStrip mnuPopupTransformMultiplier
        {
            [DebuggerNonUserCode]
            get
            {
                return _mnuPopupTransformMultiplier;
            }
            [DebuggerNonUserCode]
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                // The Opening event takes a CancelEventHandler, not an EventHandler, so the
                // delegate type here differs from the item setters while the add and remove order
                // is the same.
                CancelEventHandler obj21 = new CancelEventHandler(mnuPopupTransformMultiplier_Opening);
                if (_mnuPopupTransformMultiplier != null) _mnuPopupTransformMultiplier.Opening -= obj21;
                _mnuPopupTransformMultiplier = value;
                if (_mnuPopupTransformMultiplier != null) _mnuPopupTransformMultiplier.Opening += obj21;
            }
        }

        /// <summary>
        /// Edit entry of the transform-multiplier strip, wired to
        /// mnuPopupEditTransformMultiplier_Click.
        /// </summary>
        public virtual ToolStripMenuItem mnuPopupEditTransformMultiplier
        {
            [DebuggerNonUserCode]
            get
            {
                return _mnuPopupEditTransformMultiplier;
            }
            [DebuggerNonUserCode]
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                var obj22 = new EventHandler(mnuPopupEditTransformMultiplier_Click);
                if (_mnuPopupEditTransformMultiplier != null) _mnuPopupEditTransformMultiplier.Click -= obj22;
                _mnuPopupEditTransformMultiplier = value;
                if (_mnuPopupEditTransformMultiplier != null) _mnuPopupEditTransformMultiplier.Click += obj22;
            }
        }

        /// <summary>
        /// Positions strip, stored with no Opening handler attached here.
        /// </summary>
        public virtual ContextMenuStrip mnuPopupPositions
        {
            [DebuggerNonUserCode]
            get
            {
                return _mnuPopupPositions;
            }
            [DebuggerNonUserCode]
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _mnuPopupPositions = value;
            }
        }

        /// <summary>
        /// Close-position entry. Its Click follows the stored item, and storing a different item
        /// detaches the one before.
        /// </summary>
        public virtual ToolStripMenuItem mnuPopupPositionsClosePosition
        {
            [DebuggerNonUserCode]
            get
            {
                return _mnuPopupPositionsClosePosition;
            }
            [DebuggerNonUserCode]
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                var obj23 = new EventHandler(mnuPopupPositionsClosePosition_Click);
                if (_mnuPopupPositionsClosePosition != null) _mnuPopupPositionsClosePosition.Click -= obj23;
                _mnuPopupPositionsClosePosition = value;
                if (_mnuPopupPositionsClosePosition != null) _mnuPopupPositionsClosePosition.Click += obj23;
            }
        }

        /// <summary>
        /// Properties entry of the positions strip, with a handler separate from the other
        /// Properties entries.
        /// </summary>
        public virtual ToolStripMenuItem mnuPopupPositionsProperties
        {
            [DebuggerNonUserCode]
            get
            {
                return _mnuPopupPositionsProperties;
            }
            [DebuggerNonUserCode]
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                var obj24 = new EventHandler(mnuPopupPositionsProperties_Click);
                if (_mnuPopupPositionsProperties != null) _mnuPopupPositionsProperties.Click -= obj24;
                _mnuPopupPositionsProperties = value;
                if (_mnuPopupPositionsProperties != null) _mnuPopupPositionsProperties.Click += obj24;
            }
        }

        /// <summary>
        /// Chart-book strip, stored only. Its entries carry their own Click wiring through the
        /// properties below.
        /// </summary>
        public virtual ContextMenuStrip mnuPopupChartBook
        {
            [DebuggerNonUserCode]
            get
            {
                return _mnuPopupChartBook;
            }
            [DebuggerNonUserCode]
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _mnuPopupChartBook = value;
            }
        }

        /// <summary>
        /// New-page entry of the chart-book strip, wired through obj25.
        /// </summary>
        public virtual ToolStripMenuItem mnuPopupChartBookNewPage
        {
            [DebuggerNonUserCode]
            get
            {
                return _mnuPopupChartBookNewPage;
            }
            [DebuggerNonUserCode]
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                var obj25 = new EventHandler(mnuPopupChartBookNewPage_Click);
                if (_mnuPopupChartBookNewPage != null) _mnuPopupChartBookNewPage.Click -= obj25;
                _mnuPopupChartBookNewPage = value;
                if (_mnuPopupChartBookNewPage != null) _mnuPopupChartBookNewPage.Click += obj25;
            }
        }

        /// <summary>
        /// Add entry, wired to mnuPopupChartBookAdd_Click on the same remove-then-add order.
        /// </summary>
        public virtual ToolStripMenuItem mnuPopupChartBookAdd
        {
            [DebuggerNonUserCode]
            get
            {
                return _mnuPopupChartBookAdd;
            }
            [DebuggerNonUserCode]
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                var obj26 = new EventHandler(mnuPopupChartBookAdd_Click);
                if (_mnuPopupChartBookAdd != null) _mnuPopupChartBookAdd.Click -= obj26;
                _mnuPopupChartBookAdd = value;
                if (_mnuPopupChartBookAdd != null) _mnuPopupChartBookAdd.Click += obj26;
            }
        }

        /// <summary>
        /// Copy-layout entry. Setting the same item again leaves it with a single Click
        /// subscription.
        /// </summary>
        public virtual ToolStripMenuItem mnuPopupChartBookCopyLayout
        {
            [DebuggerNonUserCode]
            get
            {
                return _mnuPopupChartBookCopyLayout;
            }
            [DebuggerNonUserCode]
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                var obj27 = new EventHandler(mnuPopupChartBookCopyLayout_Click);
                if (_mnuPopupChartBookCopyLayout != null) _mnuPopupChartBookCopyLayout.Click -= obj27;
                _mnuPopupChartBookCopyLayout = value;
                if (_mnuPopupChartBookCopyLayout != null) _mnuPopupChartBookCopyLayout.Click += obj27;
            }
        }

        /// <summary>
        /// Rename entry, wired to mnuPopupChartBookRename_Click.
        /// </summary>
        public virtual ToolStripMenuItem mnuPopupChartBookRename
        {
            [DebuggerNonUserCode]
            get
            {
                return _mnuPopupChartBookRename;
            }
            [DebuggerNonUserCode]
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                var obj28 = new EventHandler(mnuPopupChartBookRename_Click);
                if (_mnuPopupChartBookRename != null) _mnuPopupChartBookRename.Click -= obj28;
                _mnuPopupChartBookRename = value;
                if (_mnuPopupChartBookRename != null) _mnuPopupChartBookRename.Click += obj28;
            }
        }

        /// <summary>
        /// Print entry. Its handler is attached only while this item is the one stored.
        /// </summary>
        public virtual ToolStripMenuItem mnuPopupChartBookPrint
        {
            [DebuggerNonUserCode]
            get
            {
                return _mnuPopupChartBookPrint;
            }
            [DebuggerNonUserCode]
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                var obj29 = new EventHandler(mnuPopupChartBookPrint_Click);
                if (_mnuPopupChartBookPrint != null) _mnuPopupChartBookPrint.Click -= obj29;
                _mnuPopupChartBookPrint = value;
                if (_mnuPopupChartBookPrint != null) _mnuPopupChartBookPrint.Click += obj29;
            }
        }

        /// <summary>
        /// Chart-book separator, stored with no event wiring.
        /// </summary>
        public virtual ToolStripSeparator mnuPopupChartBookSeparator
        {
            [DebuggerNonUserCode]
            get
            {
                return _mnuPopupChartBookSeparator;
            }
            [DebuggerNonUserCode]
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _mnuPopupChartBookSeparator = value;
            }
        }

        /// <summary>
        /// Delete entry of the chart-book strip. Clearing it with null detaches its Click handler.
        /// </summary>
        public virtual ToolStripMenuItem mnuPopupChartBookDelete
        {
            [DebuggerNonUserCode]
            get
            {
                return _mnuPopupChartBookDelete;
            }
            [DebuggerNonUserCode]
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                var obj30 = new EventHandler(mnuPopupChartBookDelete_Click);
                if (_mnuPopupChartBookDelete != null) _mnuPopupChartBookDelete.Click -= obj30;
                _mnuPopupChartBookDelete = value;
                if (_mnuPopupChartBookDelete != null) _mnuPopupChartBookDelete.Click += obj30;
            }
        }

        /// <summary>
        /// Alerts strip, stored only, with no Opening handler from this setter.
        /// </summary>
        public virtual ContextMenuStrip mnuPopupAlerts
        {
            [DebuggerNonUserCode]
            get
            {
                return _mnuPopupAlerts;
            }
            [DebuggerNonUserCode]
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _mnuPopupAlerts = value;
            }
        }

        /// <summary>
        /// Single-delete entry of the alerts strip, wired through obj31.
        /// </summary>
        public virtual ToolStripMenuItem mnuPopupAlertsDelete
        {
            [DebuggerNonUserCode]
            get
            {
                return _mnuPopupAlertsDelete;
            }
            [DebuggerNonUserCode]
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                var obj31 = new EventHandler(mnuPopupAlertsDelete_Click);
                if (_mnuPopupAlertsDelete != null) _mnuPopupAlertsDelete.Click -= obj31;
                _mnuPopupAlertsDelete = value;
                if (_mnuPopupAlertsDelete != null) _mnuPopupAlertsDelete.Click += obj31;
            }
        }

        /// <summary>
        /// Alerts separator, stored only.
        /// </summary>
        public virtual ToolStripSeparator mnuPopupAlertsSeparator
        {
            [DebuggerNonUserCode]
            get
            {
                return _mnuPopupAlertsSeparator;
            }
            [DebuggerNonUserCode]
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _mnuPopupAlertsSeparator = value;
            }
        }

        /// <summary>
        /// Delete-all entry, with its own handler distinct from the single delete above. Replacing
        /// one does not disturb the other.
        /// </summary>
        public virtual ToolStripMenuItem mnuPopupAlertsDeleteAll
        {
            [DebuggerNonUserCode]
            get
            {
                return _mnuPopupAlertsDeleteAll;
            }
            [DebuggerNonUserCode]
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                var obj32 = new EventHandler(mnuPopupAlertsDeleteAll_Click);
                if (_mnuPopupAlertsDeleteAll != null) _mnuPopupAlertsDeleteAll.Click -= obj32;
                _mnuPopupAlertsDeleteAll = value;
                if (_mnuPopupAlertsDeleteAll != null) _mnuPopupAlertsDeleteAll.Click += obj32;
            }
        }

        /// <summary>
        /// Entry that deletes all unacknowledged alerts, wired through obj33. It is the last wired
        /// item, on the same detach-store-attach order as every other.
        /// </summary>
        public virtual ToolStripMenuItem mnuPopupAlertsDeleteAllUnacknowledged
        {
            [DebuggerNonUserCode]
            get
            {
                return _mnuPopupAlertsDeleteAllUnacknowledged;
            }
            [DebuggerNonUserCode]
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                var obj33 = new EventHandler(mnuPopupAlertsDeleteAllUnacknowledged_Click);
                if (_mnuPopupAlertsDeleteAllUnacknowledged != null) _mnuPopupAlertsDeleteAllUnacknowledged.Click -= obj33;
                _mnuPopupAlertsDeleteAllUnacknowledged = value;
                if (_mnuPopupAlertsDeleteAllUnacknowledged != null) _mnuPopupAlertsDeleteAllUnacknowledged.Click += obj33;
            }
        }
    }
}
