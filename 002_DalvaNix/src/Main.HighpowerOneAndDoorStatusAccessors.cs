/*
 * Wraps the form's menu items, context menus, timer and status bar in properties whose setters
 * keep one event subscription on whichever object is stored, and ends with the form's Dispose
 * override. Each setter runs the same three steps in a fixed order: it unhooks the handler from
 * the old object, stores the new one in the backing field, and hooks the handler to the new
 * object. Every accessor is marked Synchronized, so all of them share one lock on the form
 * instance, and two accessors of the same form never run at once on different threads. The wiring
 * stays correct only when assignments go through the property, not the field.
 */
using System;
using Microsoft.Win32;
using System.Windows.Forms;
using System.Threading;
using System.Management;
using Microsoft.Reporting.WinForms;
using System.Data.SqlClient;
using System.Runtime.CompilerServices;
using System.Dynamic;


namespace DalvaNix
{
    public partial class Main : System.Windows.Forms.Form
    {
        /// <summary>
        /// Every property of this kind keeps exactly one Click subscription, on whichever item is
        /// currently stored. Assigning another item moves ConnectAllDevices_Click to it, and
        /// assigning null leaves no item wired.
        /// </summary>
        internal System.Windows.Forms.MenuItem MenuItem263
        {
            // For an instance member, Synchronized locks on this form object. Getter and setter
            // take the same lock, so a read waits for a swap in progress. Any other code that
            // locks on the form competes for this lock too.
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                // The lock covers only this read. As soon as the reference is returned, another
                // thread can run the setter. The caller then keeps the old item, which by then no
                // longer has the handler attached.
                return _MenuItem263;
            }
            // Writing the backing field _MenuItem263 directly skips this wiring. The new item
            // would then not raise ConnectAllDevices_Click, and the old one would keep raising it.
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                // The old item must be unhooked before the field is overwritten, because
                // afterwards nothing refers to it any more. If it stayed hooked, its delegate
                // would keep pointing at this form and its clicks would still run the handler.
                if (_MenuItem263 != null)
                {
                    // A freshly built delegate still removes the earlier one, since delegate
                    // equality compares target and method, not instance.
                    _MenuItem263.Click -= new System.EventHandler(ConnectAllDevices_Click);
                }
                // This is assigned after the unhook and before the hook. If the same item is
                // assigned twice, it is first removed and then added again, so the handler still
                // runs once per click, not twice.
                _MenuItem263 = value;
                // A null value only detaches. The getter then returns null, so callers must expect
                // null after such an assignment.
                if (_MenuItem263 != null)
                {
                    // Worked case: with item A stored, assigning item B removes
                    // ConnectAllDevices_Click from A and adds it to B. A later click on A runs
                    // nothing from this property, and a click on B runs the handler once. Because
                    // the getter takes the same lock, a reader never sees B before its handler is
                    // attached.
                    _MenuItem263.Click += new System.EventHandler(ConnectAllDevices_Click);
                }
            }
        }

        /// <summary>
        /// This follows the same pattern as MenuItem263, carrying DisconnectAllDevices_Click.
        /// </summary>
        internal System.Windows.Forms.MenuItem MenuItem264
        {
            // Both accessors of every property in this part of the form lock the same form
            // instance. A read of MenuItem264 therefore waits while MenuItem263 or any other
            // property is being set.
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _MenuItem264;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                // Removing a delegate that is not in an event's list leaves the list unchanged and
                // throws nothing. This check is needed only because -= on a null item would throw
                // a NullReferenceException.
                if (_MenuItem264 != null)
                {
                    // The -= must name the same method as the += below. With any other method the
                    // removal finds no match, and the old item keeps DisconnectAllDevices_Click.
                    _MenuItem264.Click -= new System.EventHandler(DisconnectAllDevices_Click);
                }
                _MenuItem264 = value;
                if (_MenuItem264 != null)
                {
                    // If the same item object is also stored in MenuItem263, it now carries both
                    // ConnectAllDevices_Click and DisconnectAllDevices_Click. One click then runs
                    // both, in the order they were attached.
                    _MenuItem264.Click += new System.EventHandler(DisconnectAllDevices_Click);
                }
            }
        }

        /// <summary>
        /// The Tick handler follows whichever timer is stored here. Replacing the timer moves
        /// TimeDisplayUpdate_Tick to the new one. This setter neither starts nor stops either
        /// timer.
        /// </summary>
        internal System.Windows.Forms.Timer TimeDisplayUpdate
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                // The timer object is returned as stored. Neither accessor reads or changes its
                // Enabled or Interval values.
                return _TimeDisplayUpdate;
            }
            // The old timer's Tick subscription is removed first. Otherwise both timers could
            // drive TimeDisplayUpdate_Tick once the new one runs.
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_TimeDisplayUpdate != null)
                {
                    // A timer that is still running keeps ticking after this line, but its ticks
                    // no longer reach TimeDisplayUpdate_Tick.
                    _TimeDisplayUpdate.Tick -= new System.EventHandler(TimeDisplayUpdate_Tick);
                }
                _TimeDisplayUpdate = value;
                if (_TimeDisplayUpdate != null)
                {
                    // Example: running timer A is replaced by stopped timer B. After this line A's
                    // ticks reach nothing here, and TimeDisplayUpdate_Tick does not run until
                    // something starts B.
                    _TimeDisplayUpdate.Tick += new System.EventHandler(TimeDisplayUpdate_Tick);
                }
            }
        }

        /// <summary>
        /// Carries MenuItem207_Click in the same detach, store, attach order described for
        /// MenuItem263.
        /// </summary>
        internal System.Windows.Forms.MenuItem MenuItem207
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _MenuItem207;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_MenuItem207 != null)
                {
                    // When the field holds null, this removal is skipped and only the += below
                    // runs.
                    _MenuItem207.Click -= new System.EventHandler(MenuItem207_Click);
                }
                // Assigning null when the field is already null skips both checks. Nothing is
                // added or removed, and the call has no effect beyond taking the lock.
                _MenuItem207 = value;
                if (_MenuItem207 != null)
                {
                    _MenuItem207.Click += new System.EventHandler(MenuItem207_Click);
                }
            }
        }

        /// <summary>
        /// Carries MenuItem203_Click. The subscription lives on the stored item, so the form's
        /// field and the item's own Click list must change together, which this setter does in one
        /// locked step.
        /// </summary>
        internal System.Windows.Forms.MenuItem MenuItem203
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _MenuItem203;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_MenuItem203 != null)
                {
                    _MenuItem203.Click -= new System.EventHandler(MenuItem203_Click);
                }
                _MenuItem203 = value;
                if (_MenuItem203 != null)
                {
                    // If other code has also subscribed to Click on this item, the handlers run in
                    // subscription order. Reassigning the same item removes and re-adds
                    // MenuItem203_Click, so it then runs last.
                    _MenuItem203.Click += new System.EventHandler(MenuItem203_Click);
                }
            }
        }

        /// <summary>
        /// The handler here is AsyncPortConnect_Click, and MenuItem214 below carries
        /// AsyncPortDisconnect_Click. Both are moved the same way as MenuItem263.
        /// </summary>
        internal System.Windows.Forms.MenuItem MenuItem266
        {
            // The lock taken here is the one every accessor of this form shares. The connect and
            // disconnect items therefore cannot be swapped at the same moment from two threads.
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _MenuItem266;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_MenuItem266 != null)
                {
                    _MenuItem266.Click -= new System.EventHandler(AsyncPortConnect_Click);
                }
                _MenuItem266 = value;
                if (_MenuItem266 != null)
                {
                    // After this line a click on the new item runs AsyncPortConnect_Click once.
                    // The item stored in MenuItem214 is not affected.
                    _MenuItem266.Click += new System.EventHandler(AsyncPortConnect_Click);
                }
            }
        }

        internal System.Windows.Forms.MenuItem MenuItem214
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _MenuItem214;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_MenuItem214 != null)
                {
                    _MenuItem214.Click -= new System.EventHandler(AsyncPortDisconnect_Click);
                }
                _MenuItem214 = value;
                if (_MenuItem214 != null)
                {
                    // MenuItem214 and MenuItem266 are independent: setting either to null leaves
                    // the other's handler in place.
                    _MenuItem214.Click += new System.EventHandler(AsyncPortDisconnect_Click);
                }
            }
        }

        /// <summary>
        /// MenuItem268 and MenuItem269 carry MenuItem268_Click and MenuItem269_Click in the same
        /// detach, store, attach order as MenuItem263.
        /// </summary>
        internal System.Windows.Forms.MenuItem MenuItem268
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _MenuItem268;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_MenuItem268 != null)
                {
                    _MenuItem268.Click -= new System.EventHandler(MenuItem268_Click);
                }
                _MenuItem268 = value;
                if (_MenuItem268 != null)
                {
                    _MenuItem268.Click += new System.EventHandler(MenuItem268_Click);
                }
            }
        }

        internal System.Windows.Forms.MenuItem MenuItem269
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _MenuItem269;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_MenuItem269 != null)
                {
                    _MenuItem269.Click -= new System.EventHandler(MenuItem269_Click);
                }
                // The field holds the only reference this form keeps to the item. Once it is
                // overwritten, the old item can no longer be unhooked through this property.
                _MenuItem269 = value;
                if (_MenuItem269 != null)
                {
                    _MenuItem269.Click += new System.EventHandler(MenuItem269_Click);
                }
            }
        }

        /// <summary>
        /// The handler bound here is MenuItem271_Click_1, not a method named MenuItem271_Click.
        /// Renaming either one must keep both the -= and the += lines matching.
        /// </summary>
        internal System.Windows.Forms.MenuItem MenuItem271
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _MenuItem271;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_MenuItem271 != null)
                {
                    _MenuItem271.Click -= new System.EventHandler(MenuItem271_Click_1);
                }
                // The previous item is neither disposed nor removed from any menu here. It only
                // stops raising MenuItem271_Click_1.
                _MenuItem271 = value;
                if (_MenuItem271 != null)
                {
                    _MenuItem271.Click += new System.EventHandler(MenuItem271_Click_1);
                }
            }
        }

        /// <summary>
        /// A ContextMenu raises Popup before the menu is displayed. StatusPopupHighpowerOne_Popup
        /// can therefore change the items before the user sees them.
        /// </summary>
        internal System.Windows.Forms.ContextMenu StatusPopupHighpowerOne
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                // Returns the menu object itself, so changes a caller makes to its items act on
                // the same menu that raises Popup.
                return _StatusPopupHighpowerOne;
            }
            // Swapping the context menu moves the Popup subscription in the same order: detach
            // from the old menu, store, then attach to the new one.
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_StatusPopupHighpowerOne != null)
                {
                    // A control that still refers to the old menu can show it after this line, but
                    // StatusPopupHighpowerOne_Popup no longer runs when it opens.
                    _StatusPopupHighpowerOne.Popup -= new System.EventHandler(StatusPopupHighpowerOne_Popup);
                }
                _StatusPopupHighpowerOne = value;
                if (_StatusPopupHighpowerOne != null)
                {
                    // Example: menu M1 is replaced by M2. Opening M1 afterwards raises Popup with
                    // no handler from this form, while each opening of M2 runs
                    // StatusPopupHighpowerOne_Popup once.
                    _StatusPopupHighpowerOne.Popup += new System.EventHandler(StatusPopupHighpowerOne_Popup);
                }
            }
        }

        /// <summary>
        /// MenuItem171 through MenuItem298 below each carry the handler named after the item, with
        /// the same unhook, store and hook steps as MenuItem263.
        /// </summary>
        internal System.Windows.Forms.MenuItem MenuItem171
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _MenuItem171;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_MenuItem171 != null)
                {
                    _MenuItem171.Click -= new System.EventHandler(MenuItem171_Click);
                }
                // The new item is stored before its handler is attached, but the lock keeps any
                // reader waiting until both steps are done.
                _MenuItem171 = value;
                if (_MenuItem171 != null)
                {
                    // Each click on the stored item runs MenuItem171_Click on the UI thread that
                    // owns the menu, since Windows Forms raises Click there.
                    _MenuItem171.Click += new System.EventHandler(MenuItem171_Click);
                }
            }
        }

        internal System.Windows.Forms.MenuItem MenuItem284
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _MenuItem284;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_MenuItem284 != null)
                {
                    _MenuItem284.Click -= new System.EventHandler(MenuItem284_Click);
                }
                _MenuItem284 = value;
                // If one MenuItem object were assigned to both MenuItem284 and MenuItem285, each
                // setter would add its own handler. A click would then run both MenuItem284_Click
                // and MenuItem285_Click.
                if (_MenuItem284 != null)
                {
                    _MenuItem284.Click += new System.EventHandler(MenuItem284_Click);
                }
            }
        }

        internal System.Windows.Forms.MenuItem MenuItem285
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _MenuItem285;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_MenuItem285 != null)
                {
                    _MenuItem285.Click -= new System.EventHandler(MenuItem285_Click);
                }
                _MenuItem285 = value;
                if (_MenuItem285 != null)
                {
                    // Clearing MenuItem284 afterwards would remove only MenuItem284_Click from
                    // such a shared item, and MenuItem285_Click would stay.
                    _MenuItem285.Click += new System.EventHandler(MenuItem285_Click);
                }
            }
        }

        internal System.Windows.Forms.MenuItem MenuItem287
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _MenuItem287;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_MenuItem287 != null)
                {
                    _MenuItem287.Click -= new System.EventHandler(MenuItem287_Click);
                }
                _MenuItem287 = value;
                if (_MenuItem287 != null)
                {
                    _MenuItem287.Click += new System.EventHandler(MenuItem287_Click);
                }
            }
        }

        internal System.Windows.Forms.MenuItem MenuItem294
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                // Both accessors take the form's lock, so a read from any thread blocks while
                // another thread is inside any accessor of this form.
                return _MenuItem294;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_MenuItem294 != null)
                {
                    _MenuItem294.Click -= new System.EventHandler(MenuItem294_Click);
                }
                _MenuItem294 = value;
                if (_MenuItem294 != null)
                {
                    _MenuItem294.Click += new System.EventHandler(MenuItem294_Click);
                }
            }
        }

        internal System.Windows.Forms.MenuItem MenuItem296
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _MenuItem296;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_MenuItem296 != null)
                {
                    _MenuItem296.Click -= new System.EventHandler(MenuItem296_Click);
                }
                _MenuItem296 = value;
                if (_MenuItem296 != null)
                {
                    _MenuItem296.Click += new System.EventHandler(MenuItem296_Click);
                }
            }
        }

        internal System.Windows.Forms.MenuItem MenuItem298
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _MenuItem298;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_MenuItem298 != null)
                {
                    _MenuItem298.Click -= new System.EventHandler(MenuItem298_Click);
                }
                _MenuItem298 = value;
                if (_MenuItem298 != null)
                {
                    // After this line the old item, if any, raises Click without MenuItem298_Click
                    // attached, even if it is still shown in a menu.
                    _MenuItem298.Click += new System.EventHandler(MenuItem298_Click);
                }
            }
        }

        /// <summary>
        /// This menu is wired to DeviceMenu9000_Popup, a handler whose name does not match the
        /// property. The -= and += lines must name the same method, or the old menu keeps its
        /// subscription.
        /// </summary>
        internal System.Windows.Forms.ContextMenu DeviceMenuHighpowerOne
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _DeviceMenuHighpowerOne;
            }
            // The unhook, store and hook steps run under the lock on this form, the same as for
            // the other properties.
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                // If the old menu is currently displayed, removing the Popup handler does not
                // close it. Only later openings are affected.
                if (_DeviceMenuHighpowerOne != null)
                {
                    _DeviceMenuHighpowerOne.Popup -= new System.EventHandler(DeviceMenu9000_Popup);
                }
                _DeviceMenuHighpowerOne = value;
                if (_DeviceMenuHighpowerOne != null)
                {
                    // Opening the new menu runs DeviceMenu9000_Popup with that menu as sender. The
                    // old menu, if still attached to a control, opens without it.
                    _DeviceMenuHighpowerOne.Popup += new System.EventHandler(DeviceMenu9000_Popup);
                }
            }
        }

        /// <summary>
        /// MenuItem288 through MenuItem308 below each carry the handler named after the item, wired
        /// like MenuItem263.
        /// </summary>
        internal System.Windows.Forms.MenuItem MenuItem288
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _MenuItem288;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_MenuItem288 != null)
                {
                    _MenuItem288.Click -= new System.EventHandler(MenuItem288_Click);
                }
                // Setting this to null before assigning a new item leaves no item wired in
                // between. A click on the old item during that gap runs nothing from here.
                _MenuItem288 = value;
                if (_MenuItem288 != null)
                {
                    _MenuItem288.Click += new System.EventHandler(MenuItem288_Click);
                }
            }
        }

        internal System.Windows.Forms.MenuItem MenuItem290
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _MenuItem290;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_MenuItem290 != null)
                {
                    // This removal does not depend on the old item still being part of a menu. An
                    // item already taken out of its menu is unhooked the same way.
                    _MenuItem290.Click -= new System.EventHandler(MenuItem290_Click);
                }
                _MenuItem290 = value;
                if (_MenuItem290 != null)
                {
                    // The handler is attached even when the item is not yet in any menu. The
                    // subscription is on the item object, so it still holds once the item is
                    // placed.
                    _MenuItem290.Click += new System.EventHandler(MenuItem290_Click);
                }
            }
        }

        internal System.Windows.Forms.MenuItem MenuItem291
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _MenuItem291;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_MenuItem291 != null)
                {
                    _MenuItem291.Click -= new System.EventHandler(MenuItem291_Click);
                }
                _MenuItem291 = value;
                // A null value here leaves MenuItem291 empty. A later non-null assignment attaches
                // MenuItem291_Click afresh, with no leftover subscription on any older item.
                if (_MenuItem291 != null)
                {
                    _MenuItem291.Click += new System.EventHandler(MenuItem291_Click);
                }
            }
        }

        internal System.Windows.Forms.MenuItem MenuItem299
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _MenuItem299;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_MenuItem299 != null)
                {
                    _MenuItem299.Click -= new System.EventHandler(MenuItem299_Click);
                }
                _MenuItem299 = value;
                if (_MenuItem299 != null)
                {
                    // A MenuItem raises Click whether the user picks it or code calls PerformClick
                    // on it, so once attached, MenuItem299_Click runs in both cases.
                    _MenuItem299.Click += new System.EventHandler(MenuItem299_Click);
                }
            }
        }

        internal System.Windows.Forms.MenuItem MenuItem302
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _MenuItem302;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_MenuItem302 != null)
                {
                    _MenuItem302.Click -= new System.EventHandler(MenuItem302_Click);
                }
                // The stored item is the only state these accessors share. No other field is read
                // or written, so the setter touches only this item's Click list.
                _MenuItem302 = value;
                if (_MenuItem302 != null)
                {
                    _MenuItem302.Click += new System.EventHandler(MenuItem302_Click);
                }
            }
        }

        internal System.Windows.Forms.MenuItem MenuItem306
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _MenuItem306;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_MenuItem306 != null)
                {
                    _MenuItem306.Click -= new System.EventHandler(MenuItem306_Click);
                }
                _MenuItem306 = value;
                if (_MenuItem306 != null)
                {
                    // Replacing MenuItem306 with a new MenuItem leaves the old one's Click list
                    // without this form's handler. Through this event, the old object then holds
                    // no reference back to the form.
                    _MenuItem306.Click += new System.EventHandler(MenuItem306_Click);
                }
            }
        }

        internal System.Windows.Forms.MenuItem MenuItem308
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _MenuItem308;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_MenuItem308 != null)
                {
                    // The old item is used only to unhook it, and it stays in any menu that holds
                    // it.
                    _MenuItem308.Click -= new System.EventHandler(MenuItem308_Click);
                }
                _MenuItem308 = value;
                if (_MenuItem308 != null)
                {
                    _MenuItem308.Click += new System.EventHandler(MenuItem308_Click);
                }
            }
        }

        /// <summary>
        /// MenuItem310 raises DevicePropertiesHighpowerOne_Click, a handler not named after the
        /// item. Any rename must change both lines below together.
        /// </summary>
        internal System.Windows.Forms.MenuItem MenuItem310
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _MenuItem310;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_MenuItem310 != null)
                {
                    _MenuItem310.Click -= new System.EventHandler(DevicePropertiesHighpowerOne_Click);
                }
                _MenuItem310 = value;
                if (_MenuItem310 != null)
                {
                    // A click on the stored item reaches DevicePropertiesHighpowerOne_Click with
                    // the item as sender, so that handler can tell which menu item raised it.
                    _MenuItem310.Click += new System.EventHandler(DevicePropertiesHighpowerOne_Click);
                }
            }
        }

        /// <summary>
        /// MenuItem300 and MenuItem304 carry MenuItem300_Click and MenuItem304_Click in the same
        /// order as MenuItem263.
        /// </summary>
        internal System.Windows.Forms.MenuItem MenuItem300
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _MenuItem300;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_MenuItem300 != null)
                {
                    _MenuItem300.Click -= new System.EventHandler(MenuItem300_Click);
                }
                _MenuItem300 = value;
                if (_MenuItem300 != null)
                {
                    _MenuItem300.Click += new System.EventHandler(MenuItem300_Click);
                }
            }
        }

        internal System.Windows.Forms.MenuItem MenuItem304
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _MenuItem304;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_MenuItem304 != null)
                {
                    _MenuItem304.Click -= new System.EventHandler(MenuItem304_Click);
                }
                _MenuItem304 = value;
                if (_MenuItem304 != null)
                {
                    // From here on, each click on the stored item runs MenuItem304_Click once.
                    _MenuItem304.Click += new System.EventHandler(MenuItem304_Click);
                }
            }
        }

        /// <summary>
        /// When disposing is false, the call comes from the finalizer. Other managed objects may
        /// already be finalized then, so they are released only when disposing is true.
        /// </summary>
        protected override void Dispose( bool disposing )
        {
            // Form.Dispose() reaches here with disposing set to true. Nothing in this method sets
            // the properties above to null, so the event subscriptions they made stay in place on
            // the items.
            if ( disposing )
            {
                // components may be null, so it is checked before Dispose is called on it.
                if (components != null) 
                {
                    // The container is not set to null after this call, so a second Dispose(true)
                    // reaches components.Dispose again.
                    components.Dispose();
                }
			}
            // The base call runs on both paths, so the Form releases its own resources even when
            // disposing is false.
            base.Dispose( disposing );
        }

        /// <summary>
        /// The status bar uses MouseEventHandler, not EventHandler. StatusBar1_MouseMove therefore
        /// gets the pointer position through MouseEventArgs.
        /// </summary>
        internal System.Windows.Forms.StatusBar StatusBar1
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _StatusBar1;
            }
            // The old status bar is unhooked first, so that its mouse moves no longer reach
            // StatusBar1_MouseMove once a new bar is stored.
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                // The old bar may still be on the form when it is replaced. Only its MouseMove
                // link to this handler is cut.
                if (_StatusBar1 != null)
                {
                    // The removal must be a MouseEventHandler, like the one added. MouseMove takes
                    // only that delegate type, so an EventHandler would not compile here.
                    _StatusBar1.MouseMove -= new System.Windows.Forms.MouseEventHandler(StatusBar1_MouseMove);
                }
                _StatusBar1 = value;
                if (_StatusBar1 != null)
                {
                    // MouseMove is raised for each pointer move over the bar, so
                    // StatusBar1_MouseMove can run many times while the pointer crosses it.
                    _StatusBar1.MouseMove += new System.Windows.Forms.MouseEventHandler(StatusBar1_MouseMove);
                }
            }
        }

        /// <summary>
        /// This follows the same pattern as MenuItem263, carrying MenuItem9_Click.
        /// </summary>
        internal System.Windows.Forms.MenuItem MenuItem9
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _MenuItem9;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_MenuItem9 != null)
                {
                    _MenuItem9.Click -= new System.EventHandler(MenuItem9_Click);
                }
                _MenuItem9 = value;
                if (_MenuItem9 != null)
                {
                    _MenuItem9.Click += new System.EventHandler(MenuItem9_Click);
                }
            }
        }

        /// <summary>
        /// MenuItem2, MenuItem35, MenuItem47 and MenuItem48 below each carry the handler named
        /// after the item, wired like MenuItem9.
        /// </summary>
        internal System.Windows.Forms.MenuItem MenuItem2
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _MenuItem2;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_MenuItem2 != null)
                {
                    _MenuItem2.Click -= new System.EventHandler(MenuItem2_Click);
                }
                _MenuItem2 = value;
                if (_MenuItem2 != null)
                {
                    _MenuItem2.Click += new System.EventHandler(MenuItem2_Click);
                }
            }
        }

        internal System.Windows.Forms.MenuItem MenuItem35
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _MenuItem35;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_MenuItem35 != null)
                {
                    _MenuItem35.Click -= new System.EventHandler(MenuItem35_Click);
                }
                // The assignment sits between the detach and the attach. Placing it before the
                // detach would remove the handler from the new item instead of the old one.
                _MenuItem35 = value;
                if (_MenuItem35 != null)
                {
                    _MenuItem35.Click += new System.EventHandler(MenuItem35_Click);
                }
            }
        }

        internal System.Windows.Forms.MenuItem MenuItem47
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _MenuItem47;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_MenuItem47 != null)
                {
                    _MenuItem47.Click -= new System.EventHandler(MenuItem47_Click);
                }
                _MenuItem47 = value;
                if (_MenuItem47 != null)
                {
                    // If the item passed in already has MenuItem47_Click attached by other code,
                    // this adds a second subscription, and each click runs the handler twice.
                    _MenuItem47.Click += new System.EventHandler(MenuItem47_Click);
                }
            }
        }

        internal System.Windows.Forms.MenuItem MenuItem48
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _MenuItem48;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_MenuItem48 != null)
                {
                    // The removal affects only this form's MenuItem48_Click. Handlers that other
                    // code attached to the old item's Click stay on it.
                    _MenuItem48.Click -= new System.EventHandler(MenuItem48_Click);
                }
                _MenuItem48 = value;
                if (_MenuItem48 != null)
                {
                    _MenuItem48.Click += new System.EventHandler(MenuItem48_Click);
                }
            }
        }

        /// <summary>
        /// The handler bound here is MenuItem3_Click_1. The -= and += lines must keep naming the
        /// same method, or the old item stays subscribed.
        /// </summary>
        internal System.Windows.Forms.MenuItem MenuItem3
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _MenuItem3;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_MenuItem3 != null)
                {
                    _MenuItem3.Click -= new System.EventHandler(MenuItem3_Click_1);
                }
                _MenuItem3 = value;
                if (_MenuItem3 != null)
                {
                    _MenuItem3.Click += new System.EventHandler(MenuItem3_Click_1);
                }
            }
        }

        /// <summary>
        /// MenuItem273 through MenuItem281 below each carry the handler named after the item, with
        /// the same three steps as MenuItem263.
        /// </summary>
        internal System.Windows.Forms.MenuItem MenuItem273
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _MenuItem273;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_MenuItem273 != null)
                {
                    _MenuItem273.Click -= new System.EventHandler(MenuItem273_Click);
                }
                _MenuItem273 = value;
                if (_MenuItem273 != null)
                {
                    _MenuItem273.Click += new System.EventHandler(MenuItem273_Click);
                }
            }
        }

        internal System.Windows.Forms.MenuItem MenuItem274
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _MenuItem274;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_MenuItem274 != null)
                {
                    _MenuItem274.Click -= new System.EventHandler(MenuItem274_Click);
                }
                // Beyond null, the setter checks nothing about the item. A hidden item, or one not
                // yet added to a menu, is wired just the same.
                _MenuItem274 = value;
                if (_MenuItem274 != null)
                {
                    _MenuItem274.Click += new System.EventHandler(MenuItem274_Click);
                }
            }
        }

        internal System.Windows.Forms.MenuItem MenuItem276
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _MenuItem276;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_MenuItem276 != null)
                {
                    // The setter never compares value with the current item, so setting the same
                    // item costs a full detach and attach under the lock.
                    _MenuItem276.Click -= new System.EventHandler(MenuItem276_Click);
                }
                _MenuItem276 = value;
                if (_MenuItem276 != null)
                {
                    _MenuItem276.Click += new System.EventHandler(MenuItem276_Click);
                }
            }
        }

        internal System.Windows.Forms.MenuItem MenuItem278
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _MenuItem278;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_MenuItem278 != null)
                {
                    _MenuItem278.Click -= new System.EventHandler(MenuItem278_Click);
                }
                _MenuItem278 = value;
                if (_MenuItem278 != null)
                {
                    // The lock is re-entrant for the thread that holds it. Code running inside one
                    // accessor of this form on the same thread could enter this one without
                    // blocking.
                    _MenuItem278.Click += new System.EventHandler(MenuItem278_Click);
                }
            }
        }

        internal System.Windows.Forms.MenuItem MenuItem279
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _MenuItem279;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_MenuItem279 != null)
                {
                    _MenuItem279.Click -= new System.EventHandler(MenuItem279_Click);
                }
                // No other accessor of this form can run between this store and the += below,
                // because the lock is held throughout the setter.
                _MenuItem279 = value;
                if (_MenuItem279 != null)
                {
                    _MenuItem279.Click += new System.EventHandler(MenuItem279_Click);
                }
            }
        }

        internal System.Windows.Forms.MenuItem MenuItem281
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _MenuItem281;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_MenuItem281 != null)
                {
                    _MenuItem281.Click -= new System.EventHandler(MenuItem281_Click);
                }
                _MenuItem281 = value;
                if (_MenuItem281 != null)
                {
                    _MenuItem281.Click += new System.EventHandler(MenuItem281_Click);
                }
            }
        }

        /// <summary>
        /// Enabled4 is an ordinary MenuItem property, and Enabled4_Click is wired the same way as
        /// the numbered items.
        /// </summary>
        internal System.Windows.Forms.MenuItem Enabled4
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _Enabled4;
            }
            // Setting Enabled4 to null stops Enabled4_Click from running for the previous item.
            // The item itself is not disposed here.
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_Enabled4 != null)
                {
                    _Enabled4.Click -= new System.EventHandler(Enabled4_Click);
                }
                // The item is stored whether or not its Enabled flag is set. The setter reads
                // nothing from it except the null check.
                _Enabled4 = value;
                if (_Enabled4 != null)
                {
                    _Enabled4.Click += new System.EventHandler(Enabled4_Click);
                }
            }
        }

        /// <summary>
        /// Enabled1 to Enabled4 each carry their own handler. Each one must keep its -= and +=
        /// lines naming the same method.
        /// </summary>
        internal System.Windows.Forms.MenuItem Enabled1
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                // Returns the item itself, so a caller can change its Text or Checked state
                // without affecting the subscription.
                return _Enabled1;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_Enabled1 != null)
                {
                    _Enabled1.Click -= new System.EventHandler(Enabled1_Click);
                }
                _Enabled1 = value;
                if (_Enabled1 != null)
                {
                    // Enabled1_Click is attached only to the item stored here. Enabled2, Enabled3
                    // and Enabled4 hold separate items with their own handlers, unless the same
                    // object is assigned to more than one of them.
                    _Enabled1.Click += new System.EventHandler(Enabled1_Click);
                }
            }
        }

        internal System.Windows.Forms.MenuItem Enabled3
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _Enabled3;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_Enabled3 != null)
                {
                    _Enabled3.Click -= new System.EventHandler(Enabled3_Click);
                }
                _Enabled3 = value;
                if (_Enabled3 != null)
                {
                    // Example: assigning one MenuItem to both Enabled3 and Enabled2 leaves it
                    // carrying Enabled3_Click and Enabled2_Click, which run in the order the two
                    // setters were called.
                    _Enabled3.Click += new System.EventHandler(Enabled3_Click);
                }
            }
        }

        internal System.Windows.Forms.MenuItem Enabled2
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _Enabled2;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_Enabled2 != null)
                {
                    _Enabled2.Click -= new System.EventHandler(Enabled2_Click);
                }
                _Enabled2 = value;
                if (_Enabled2 != null)
                {
                    // Assigning null to Enabled2 afterwards removes only Enabled2_Click from that
                    // item and keeps Enabled3_Click.
                    _Enabled2.Click += new System.EventHandler(Enabled2_Click);
                }
            }
        }
    }
}
