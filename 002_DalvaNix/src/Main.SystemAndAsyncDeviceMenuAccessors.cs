/*
 * Keeps the main form's menu items and two shortcut menus behind properties whose setters move one
 * fixed event handler from the previously stored object to the newly assigned one. A setter first
 * detaches that handler from the outgoing object, then stores the new value, then attaches the
 * handler if the new value is not null. The effect is that a swap never leaves the handler on both
 * the old and the new object. Every getter and setter here is marked Synchronized, which for
 * instance members locks the Main object itself, so reads and swaps of these properties run one at
 * a time per form. Code that writes a backing field directly skips this wiring.
 */
using System.Runtime.CompilerServices;
using System.Windows.Forms;
 
namespace DalvaNix
{
    public partial class Main : Form
    {
        /// <summary>
        /// A click on whatever item is stored here runs CardholderShowCardDetail_Click. The setter
        /// is the only code in this file that attaches or detaches that handler, so the handler
        /// follows the item assigned most recently.
        /// </summary>
        internal MenuItem CardholderShowCardDetail
        {
            // Synchronized on an instance accessor holds a Monitor lock on this Main object for
            // the whole call. This read therefore waits until any synchronized getter or setter of
            // the same form has finished.
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _CardholderShowCardDetail;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                // On the first assignment the field is still null, so there is nothing to detach
                // and only the attach step below runs.
                if (_CardholderShowCardDetail != null)
                {
                    // Detaching has to happen before the field is overwritten. Once the new value
                    // is stored, nothing here still refers to the old item, and its subscription
                    // could no longer be removed.
                    _CardholderShowCardDetail.Click -= CardholderShowCardDetail_Click;
                }
 
                _CardholderShowCardDetail = value;
                // Assigning null detaches the old item and leaves the property empty. This check
                // then skips the attach step, and the getter returns null until a new item is set.
                if (_CardholderShowCardDetail != null)
                {
                    // Example: assigning item A twice runs -= and then += on A. A ends with one
                    // subscription, so one click runs the handler once, not twice.
                    _CardholderShowCardDetail.Click += CardholderShowCardDetail_Click;
                }
            }
        }
 
        /// <summary>
        /// Routes Click to SendCommand_Click, which is a different handler from the
        /// SendCommandAsyncronousDevice_Click that MenuItem248 attaches further down.
        /// </summary>
        internal MenuItem MenuItem186
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _MenuItem186;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_MenuItem186 != null)
                {
                    // Removing a delegate that is not in an event's invocation list does nothing
                    // in .NET, so this line does not throw even if the old item never had the
                    // handler.
                    _MenuItem186.Click -= SendCommand_Click;
                }
 
                _MenuItem186 = value;
                if (_MenuItem186 != null)
                {
                    _MenuItem186.Click += SendCommand_Click;
                }
            }
        }
 
        /// <summary>
        /// Wires GrantAccess_Click. Replacing the item moves that handler to the new item, so after
        /// a swap, clicking the discarded MenuItem no longer runs it.
        /// </summary>
        internal MenuItem MenuItem132
        {
            // The Monitor lock taken by Synchronized is reentrant. Code on the same thread that
            // already holds this form's lock can call the getter without deadlocking.
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _MenuItem132;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_MenuItem132 != null)
                {
                    // Only the GrantAccess_Click delegate is removed. Any other handlers attached
                    // to the same item's Click elsewhere stay in place.
                    _MenuItem132.Click -= GrantAccess_Click;
                }
 
                _MenuItem132 = value;
                if (_MenuItem132 != null)
                {
                    _MenuItem132.Click += GrantAccess_Click;
                }
            }
        }
 
        /// <summary>
        /// Suppose the same MenuItem object were assigned to both MenuItem148 and another property
        /// here. It would carry both handlers, and one click would run each of them.
        /// </summary>
        internal MenuItem MenuItem148
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _MenuItem148;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_MenuItem148 != null)
                {
                    _MenuItem148.Click -= MenuItem148_Click;
                }
 
                _MenuItem148 = value;
                if (_MenuItem148 != null)
                {
                    // The += runs while the form's lock is held, but the handler itself runs
                    // later, when the menu raises Click, and does not hold this lock.
                    _MenuItem148.Click += MenuItem148_Click;
                }
            }
        }
 
        /// <summary>
        /// Reading the property returns the stored reference itself. Callers can change the item's
        /// text or Enabled state through it without disturbing the MenuItem152_Click wiring.
        /// </summary>
        internal MenuItem MenuItem152
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _MenuItem152;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_MenuItem152 != null)
                {
                    _MenuItem152.Click -= MenuItem152_Click;
                }
 
                _MenuItem152 = value;
                if (_MenuItem152 != null)
                {
                    _MenuItem152.Click += MenuItem152_Click;
                }
            }
        }
 
        /// <summary>
        /// Binds MenuItem157_Click_1. The -= and the += below must name this same method, so
        /// renaming the handler means changing both lines together.
        /// </summary>
        internal MenuItem MenuItem157
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _MenuItem157;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_MenuItem157 != null)
                {
                    // If the removed and added methods differed, each swap would leave the first
                    // handler on the previous item and add a second, distinct one to the new item.
                    _MenuItem157.Click -= MenuItem157_Click_1;
                }
 
                _MenuItem157 = value;
                if (_MenuItem157 != null)
                {
                    _MenuItem157.Click += MenuItem157_Click_1;
                }
            }
        }
 
        /// <summary>
        /// Binds MenuItem158_Click_1. Replacing this item does not affect MenuItem157 or any other
        /// property, because this setter touches only its own field and handler.
        /// </summary>
        internal MenuItem MenuItem158
        {
            // A read here waits behind a setter of any other property on the form, because all
            // these accessors share the one lock on this instance.
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _MenuItem158;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_MenuItem158 != null)
                {
                    _MenuItem158.Click -= MenuItem158_Click_1;
                }
 
                _MenuItem158 = value;
                if (_MenuItem158 != null)
                {
                    _MenuItem158.Click += MenuItem158_Click_1;
                }
            }
        }
 
        /// <summary>
        /// Binds MenuItem136_Click. After the setter returns, only the newly stored item is
        /// subscribed, or none if null was assigned.
        /// </summary>
        internal MenuItem MenuItem136
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _MenuItem136;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_MenuItem136 != null)
                {
                    _MenuItem136.Click -= MenuItem136_Click;
                }
 
                // Storing the value sits between the two null checks, so each check tests a
                // different object: the first tests the outgoing item and the second the incoming
                // one.
                _MenuItem136 = value;
                if (_MenuItem136 != null)
                {
                    _MenuItem136.Click += MenuItem136_Click;
                }
            }
        }
 
        /// <summary>
        /// Example: set to item X, then to item Y, then to null. X gains and then loses
        /// MenuItem139_Click, Y gains and then loses it, and the property ends empty with no item
        /// wired.
        /// </summary>
        internal MenuItem MenuItem139
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _MenuItem139;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_MenuItem139 != null)
                {
                    _MenuItem139.Click -= MenuItem139_Click;
                }
 
                _MenuItem139 = value;
                if (_MenuItem139 != null)
                {
                    _MenuItem139.Click += MenuItem139_Click;
                }
            }
        }
 
        /// <summary>
        /// Binds MenuItem170_Click. Because it is attached to MenuItem.Click, the handler must
        /// match the EventHandler shape, taking a sender object and an EventArgs.
        /// </summary>
        internal MenuItem MenuItem170
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _MenuItem170;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_MenuItem170 != null)
                {
                    _MenuItem170.Click -= MenuItem170_Click;
                }
 
                _MenuItem170 = value;
                if (_MenuItem170 != null)
                {
                    _MenuItem170.Click += MenuItem170_Click;
                }
            }
        }
 
        /// <summary>
        /// Binds MenuItem175_Click. The getter is synchronized too, so a reader on another thread
        /// cannot see the field between the detach and the attach of a swap in progress.
        /// </summary>
        internal MenuItem MenuItem175
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _MenuItem175;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_MenuItem175 != null)
                {
                    _MenuItem175.Click -= MenuItem175_Click;
                }
 
                _MenuItem175 = value;
                if (_MenuItem175 != null)
                {
                    _MenuItem175.Click += MenuItem175_Click;
                }
            }
        }
 
        /// <summary>
        /// The property name and handler name do not line up here: MenuItem177 drives
        /// EmailByCardholder_Click.
        /// </summary>
        internal MenuItem MenuItem177
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _MenuItem177;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_MenuItem177 != null)
                {
                    _MenuItem177.Click -= EmailByCardholder_Click;
                }
 
                _MenuItem177 = value;
                if (_MenuItem177 != null)
                {
                    _MenuItem177.Click += EmailByCardholder_Click;
                }
            }
        }
 
        /// <summary>
        /// Binds MenuItem178_Click. The outgoing item is only unsubscribed, not disposed or removed
        /// from any menu, so it stays wherever it was placed.
        /// </summary>
        internal MenuItem MenuItem178
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _MenuItem178;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_MenuItem178 != null)
                {
                    _MenuItem178.Click -= MenuItem178_Click;
                }
 
                _MenuItem178 = value;
                if (_MenuItem178 != null)
                {
                    _MenuItem178.Click += MenuItem178_Click;
                }
            }
        }
 
        /// <summary>
        /// Binds MenuItem179_Click. The property type restricts assignments to MenuItem objects or
        /// null, and Click is the only event this setter touches.
        /// </summary>
        internal MenuItem MenuItem179
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _MenuItem179;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_MenuItem179 != null)
                {
                    _MenuItem179.Click -= MenuItem179_Click;
                }
 
                _MenuItem179 = value;
                if (_MenuItem179 != null)
                {
                    _MenuItem179.Click += MenuItem179_Click;
                }
            }
        }
 
        /// <summary>
        /// Binds MenuItem184_Click_1, whose name differs from the property by the _Click_1 suffix.
        /// </summary>
        internal MenuItem MenuItem184
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _MenuItem184;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_MenuItem184 != null)
                {
                    _MenuItem184.Click -= MenuItem184_Click_1;
                }
 
                _MenuItem184 = value;
                if (_MenuItem184 != null)
                {
                    _MenuItem184.Click += MenuItem184_Click_1;
                }
            }
        }
 
        /// <summary>
        /// Binds MenuItem15_Click. The swap sequence is identical, so what holds for the other item
        /// properties about null and repeated assignment holds here too.
        /// </summary>
        internal MenuItem MenuItem15
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _MenuItem15;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_MenuItem15 != null)
                {
                    _MenuItem15.Click -= MenuItem15_Click;
                }
 
                _MenuItem15 = value;
                if (_MenuItem15 != null)
                {
                    _MenuItem15.Click += MenuItem15_Click;
                }
            }
        }
 
        /// <summary>
        /// Binds MenuItem197_Click; the lock is released as soon as the getter returns the field.
        /// </summary>
        internal MenuItem MenuItem197
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _MenuItem197;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_MenuItem197 != null)
                {
                    _MenuItem197.Click -= MenuItem197_Click;
                }
 
                _MenuItem197 = value;
                if (_MenuItem197 != null)
                {
                    _MenuItem197.Click += MenuItem197_Click;
                }
            }
        }
 
        /// <summary>
        /// MenuItem198 and MenuItem199 drive two separate handlers, ManualPurge_Click and
        /// AutomaticPurge_Click. Swapping one of the items leaves the other's wiring untouched.
        /// </summary>
        internal MenuItem MenuItem198
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _MenuItem198;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_MenuItem198 != null)
                {
                    _MenuItem198.Click -= ManualPurge_Click;
                }
 
                _MenuItem198 = value;
                if (_MenuItem198 != null)
                {
                    _MenuItem198.Click += ManualPurge_Click;
                }
            }
        }
 
        /// <summary>
        /// Binds AutomaticPurge_Click. Assigning null here unhooks it, and the getter then returns
        /// null.
        /// </summary>
        internal MenuItem MenuItem199
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _MenuItem199;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_MenuItem199 != null)
                {
                    _MenuItem199.Click -= AutomaticPurge_Click;
                }
 
                _MenuItem199 = value;
                if (_MenuItem199 != null)
                {
                    _MenuItem199.Click += AutomaticPurge_Click;
                }
            }
        }
 
        /// <summary>
        /// Binds MenuItem130_Click. Assigning a different item moves the handler without changing
        /// anything else about either item.
        /// </summary>
        internal MenuItem MenuItem130
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _MenuItem130;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_MenuItem130 != null)
                {
                    _MenuItem130.Click -= MenuItem130_Click;
                }
 
                _MenuItem130 = value;
                if (_MenuItem130 != null)
                {
                    _MenuItem130.Click += MenuItem130_Click;
                }
            }
        }
 
        /// <summary>
        /// SetServerTimeAllDevices has no _Click suffix, but it is attached to Click, so its
        /// parameters must still match EventHandler for this line to compile.
        /// </summary>
        internal MenuItem MenuItem205
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _MenuItem205;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_MenuItem205 != null)
                {
                    _MenuItem205.Click -= SetServerTimeAllDevices;
                }
 
                _MenuItem205 = value;
                if (_MenuItem205 != null)
                {
                    _MenuItem205.Click += SetServerTimeAllDevices;
                }
            }
        }
 
        /// <summary>
        /// Binds MenuItem212_Click. As elsewhere, a repeated assignment of the same item leaves it
        /// with a single subscription.
        /// </summary>
        internal MenuItem MenuItem212
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _MenuItem212;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_MenuItem212 != null)
                {
                    _MenuItem212.Click -= MenuItem212_Click;
                }
 
                _MenuItem212 = value;
                if (_MenuItem212 != null)
                {
                    _MenuItem212.Click += MenuItem212_Click;
                }
            }
        }
 
        /// <summary>
        /// Binds MenuItem213_Click. Removing a handler that is absent has no effect, so an item
        /// never wired still swaps out cleanly.
        /// </summary>
        internal MenuItem MenuItem213
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _MenuItem213;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_MenuItem213 != null)
                {
                    _MenuItem213.Click -= MenuItem213_Click;
                }
 
                _MenuItem213 = value;
                if (_MenuItem213 != null)
                {
                    _MenuItem213.Click += MenuItem213_Click;
                }
            }
        }
 
        /// <summary>
        /// Binds MenuItem215_Click through the same detach, store, attach order.
        /// </summary>
        internal MenuItem MenuItem215
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _MenuItem215;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_MenuItem215 != null)
                {
                    _MenuItem215.Click -= MenuItem215_Click;
                }
 
                _MenuItem215 = value;
                if (_MenuItem215 != null)
                {
                    _MenuItem215.Click += MenuItem215_Click;
                }
            }
        }
 
        /// <summary>
        /// Routes Click to DeviceProperties, a method named without the _Click suffix. It is
        /// separate from AsyncronousDeviceMenuProperties_Click, which MenuItem255 attaches.
        /// </summary>
        internal MenuItem MenuItem209
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _MenuItem209;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_MenuItem209 != null)
                {
                    _MenuItem209.Click -= DeviceProperties;
                }
 
                _MenuItem209 = value;
                if (_MenuItem209 != null)
                {
                    _MenuItem209.Click += DeviceProperties;
                }
            }
        }
 
        /// <summary>
        /// Binds CardsReportComplete_Click. Here too the property name differs from the handler
        /// name.
        /// </summary>
        internal MenuItem MenuItem217
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _MenuItem217;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_MenuItem217 != null)
                {
                    _MenuItem217.Click -= CardsReportComplete_Click;
                }
 
                _MenuItem217 = value;
                if (_MenuItem217 != null)
                {
                    _MenuItem217.Click += CardsReportComplete_Click;
                }
            }
        }
 
        /// <summary>
        /// Binds MenuItem218_Click; the setter holds the form lock only for the detach, store and
        /// attach steps.
        /// </summary>
        internal MenuItem MenuItem218
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _MenuItem218;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_MenuItem218 != null)
                {
                    _MenuItem218.Click -= MenuItem218_Click;
                }
 
                _MenuItem218 = value;
                if (_MenuItem218 != null)
                {
                    _MenuItem218.Click += MenuItem218_Click;
                }
            }
        }
 
        /// <summary>
        /// Binds MenuItem225_Click. Null is a valid value and simply leaves no item wired.
        /// </summary>
        internal MenuItem MenuItem225
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _MenuItem225;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_MenuItem225 != null)
                {
                    _MenuItem225.Click -= MenuItem225_Click;
                }
 
                _MenuItem225 = value;
                if (_MenuItem225 != null)
                {
                    _MenuItem225.Click += MenuItem225_Click;
                }
            }
        }
 
        /// <summary>
        /// Binds MenuItem228_Click. The item reference returned by the getter is the one that
        /// carries the subscription.
        /// </summary>
        internal MenuItem MenuItem228
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _MenuItem228;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_MenuItem228 != null)
                {
                    _MenuItem228.Click -= MenuItem228_Click;
                }
 
                _MenuItem228 = value;
                if (_MenuItem228 != null)
                {
                    _MenuItem228.Click += MenuItem228_Click;
                }
            }
        }
 
        /// <summary>
        /// Binds MenuItem231_Click. The property is declared before MenuItem230, but order here
        /// does not matter, because each setter runs only when assigned.
        /// </summary>
        internal MenuItem MenuItem231
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _MenuItem231;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_MenuItem231 != null)
                {
                    _MenuItem231.Click -= MenuItem231_Click;
                }
 
                _MenuItem231 = value;
                if (_MenuItem231 != null)
                {
                    _MenuItem231.Click += MenuItem231_Click;
                }
            }
        }
 
        /// <summary>
        /// Binds MenuItem230_Click, independent of MenuItem231 even though the numbers are
        /// adjacent.
        /// </summary>
        internal MenuItem MenuItem230
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _MenuItem230;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_MenuItem230 != null)
                {
                    _MenuItem230.Click -= MenuItem230_Click;
                }
 
                _MenuItem230 = value;
                if (_MenuItem230 != null)
                {
                    _MenuItem230.Click += MenuItem230_Click;
                }
            }
        }
 
        /// <summary>
        /// Binds MenuItem234_Click, the last MenuItem property before the two shortcut menus.
        /// </summary>
        internal MenuItem MenuItem234
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _MenuItem234;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_MenuItem234 != null)
                {
                    _MenuItem234.Click -= MenuItem234_Click;
                }
 
                _MenuItem234 = value;
                if (_MenuItem234 != null)
                {
                    _MenuItem234.Click += MenuItem234_Click;
                }
            }
        }
 
        /// <summary>
        /// Holds a ContextMenu rather than a MenuItem and manages its Popup event. WinForms raises
        /// Popup just before the shortcut menu is shown, so DeviceMenuAsyncronous_Popup runs before
        /// its items appear.
        /// </summary>
        internal ContextMenu DeviceMenuAsyncronous
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _DeviceMenuAsyncronous;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_DeviceMenuAsyncronous != null)
                {
                    // Popup is unhooked from the old ContextMenu in the same way Click is unhooked
                    // from items, so a replaced shortcut menu no longer calls
                    // DeviceMenuAsyncronous_Popup when opened.
                    _DeviceMenuAsyncronous.Popup -= DeviceMenuAsyncronous_Popup;
                }
 
                _DeviceMenuAsyncronous = value;
                if (_DeviceMenuAsyncronous != null)
                {
                    _DeviceMenuAsyncronous.Popup += DeviceMenuAsyncronous_Popup;
                }
            }
        }
 
        /// <summary>
        /// Binds DeviceMenuAsyncronousVersion_Click, which is separate from
        /// StatusAsyncronousVersion_Click on MenuItem250.
        /// </summary>
        internal MenuItem MenuItem246
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _MenuItem246;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_MenuItem246 != null)
                {
                    _MenuItem246.Click -= DeviceMenuAsyncronousVersion_Click;
                }
 
                _MenuItem246 = value;
                if (_MenuItem246 != null)
                {
                    _MenuItem246.Click += DeviceMenuAsyncronousVersion_Click;
                }
            }
        }
 
        /// <summary>
        /// Binds SendCommandAsyncronousDevice_Click, which is distinct from SendCommand_Click on
        /// MenuItem186.
        /// </summary>
        internal MenuItem MenuItem248
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _MenuItem248;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_MenuItem248 != null)
                {
                    _MenuItem248.Click -= SendCommandAsyncronousDevice_Click;
                }
 
                _MenuItem248 = value;
                if (_MenuItem248 != null)
                {
                    _MenuItem248.Click += SendCommandAsyncronousDevice_Click;
                }
            }
        }
 
        /// <summary>
        /// Binds DeleteDeviceAsyncronous_Click. Replacing the item moves this handler to the new
        /// one.
        /// </summary>
        internal MenuItem MenuItem253
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _MenuItem253;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_MenuItem253 != null)
                {
                    _MenuItem253.Click -= DeleteDeviceAsyncronous_Click;
                }
 
                _MenuItem253 = value;
                if (_MenuItem253 != null)
                {
                    _MenuItem253.Click += DeleteDeviceAsyncronous_Click;
                }
            }
        }
 
        /// <summary>
        /// Binds AsyncronousDeviceMenuProperties_Click. It is a separate handler from
        /// DeviceProperties, which MenuItem209 uses.
        /// </summary>
        internal MenuItem MenuItem255
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _MenuItem255;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_MenuItem255 != null)
                {
                    _MenuItem255.Click -= AsyncronousDeviceMenuProperties_Click;
                }
 
                _MenuItem255 = value;
                if (_MenuItem255 != null)
                {
                    _MenuItem255.Click += AsyncronousDeviceMenuProperties_Click;
                }
            }
        }
 
        /// <summary>
        /// The second shortcut menu, with Popup bound to StatusPopupAsyncronous_Popup. The swap
        /// rules match DeviceMenuAsyncronous above, and the two menus do not share a handler.
        /// </summary>
        internal ContextMenu StatusPopupAsyncronous
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _StatusPopupAsyncronous;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_StatusPopupAsyncronous != null)
                {
                    _StatusPopupAsyncronous.Popup -= StatusPopupAsyncronous_Popup;
                }
 
                _StatusPopupAsyncronous = value;
                if (_StatusPopupAsyncronous != null)
                {
                    _StatusPopupAsyncronous.Popup += StatusPopupAsyncronous_Popup;
                }
            }
        }
 
        /// <summary>
        /// Binds StatusAsyncronousVersion_Click, paired by name with
        /// DeviceMenuAsyncronousVersion_Click but wired independently.
        /// </summary>
        internal MenuItem MenuItem250
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _MenuItem250;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_MenuItem250 != null)
                {
                    _MenuItem250.Click -= StatusAsyncronousVersion_Click;
                }
 
                _MenuItem250 = value;
                if (_MenuItem250 != null)
                {
                    _MenuItem250.Click += StatusAsyncronousVersion_Click;
                }
            }
        }
 
        /// <summary>
        /// Binds MenuItem252_Click; assigning the same item again does not double its subscription.
        /// </summary>
        internal MenuItem MenuItem252
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _MenuItem252;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_MenuItem252 != null)
                {
                    _MenuItem252.Click -= MenuItem252_Click;
                }
 
                _MenuItem252 = value;
                if (_MenuItem252 != null)
                {
                    _MenuItem252.Click += MenuItem252_Click;
                }
            }
        }
 
        /// <summary>
        /// Binds StatusPopupAsynchronous_Click. This Click handler is separate from the Popup
        /// handler of StatusPopupAsyncronous.
        /// </summary>
        internal MenuItem MenuItem260
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _MenuItem260;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_MenuItem260 != null)
                {
                    _MenuItem260.Click -= StatusPopupAsynchronous_Click;
                }
 
                _MenuItem260 = value;
                if (_MenuItem260 != null)
                {
                    _MenuItem260.Click += StatusPopupAsynchronous_Click;
                }
            }
        }
 
        /// <summary>
        /// Binds MenuItem262_Click using the same synchronized detach-then-attach setter.
        /// </summary>
        internal MenuItem MenuItem262
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _MenuItem262;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_MenuItem262 != null)
                {
                    _MenuItem262.Click -= MenuItem262_Click;
                }
 
                _MenuItem262 = value;
                if (_MenuItem262 != null)
                {
                    _MenuItem262.Click += MenuItem262_Click;
                }
            }
        }
 
        /// <summary>
        /// Reconnect has two items with separate handlers: MenuItem244 runs ReconnectTreeMenu_Click
        /// and MenuItem245 runs ReconnectStatusMenu_Click.
        /// </summary>
        internal MenuItem MenuItem244
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _MenuItem244;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_MenuItem244 != null)
                {
                    _MenuItem244.Click -= ReconnectTreeMenu_Click;
                }
 
                _MenuItem244 = value;
                if (_MenuItem244 != null)
                {
                    _MenuItem244.Click += ReconnectTreeMenu_Click;
                }
            }
        }
 
        /// <summary>
        /// Binds ReconnectStatusMenu_Click. Swapping this item leaves MenuItem244's wiring as it
        /// was.
        /// </summary>
        internal MenuItem MenuItem245
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _MenuItem245;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_MenuItem245 != null)
                {
                    _MenuItem245.Click -= ReconnectStatusMenu_Click;
                }
 
                _MenuItem245 = value;
                if (_MenuItem245 != null)
                {
                    _MenuItem245.Click += ReconnectStatusMenu_Click;
                }
            }
        }
 
        /// <summary>
        /// Disconnect mirrors Reconnect: MenuItem257 runs DisconnectTreeMenu_Click and MenuItem249
        /// runs DisconnectStatusMenu_Click, each through its own setter.
        /// </summary>
        internal MenuItem MenuItem257
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _MenuItem257;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_MenuItem257 != null)
                {
                    _MenuItem257.Click -= DisconnectTreeMenu_Click;
                }
 
                _MenuItem257 = value;
                if (_MenuItem257 != null)
                {
                    _MenuItem257.Click += DisconnectTreeMenu_Click;
                }
            }
        }
 
        /// <summary>
        /// Binds DisconnectStatusMenu_Click. It is independent of MenuItem257, so replacing one
        /// disconnect item does not unhook the other.
        /// </summary>
        internal MenuItem MenuItem249
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _MenuItem249;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_MenuItem249 != null)
                {
                    _MenuItem249.Click -= DisconnectStatusMenu_Click;
                }
 
                _MenuItem249 = value;
                if (_MenuItem249 != null)
                {
                    // Attaching only after the field is stored means that once this setter
                    // returns, the handler sits on exactly the item the getter returns.
                    _MenuItem249.Click += DisconnectStatusMenu_Click;
                }
            }
        }
    }
}
