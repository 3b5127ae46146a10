/*
 * Exposes form controls through properties whose setters move the form's event subscriptions from
 * the control being replaced to the one being assigned. The CheckBox properties carry
 * CheckedChanged to a handler named after the property. The TextBox properties carry both
 * LostFocus and KeyPress. Each setter detaches from the old control, stores the new one in its
 * backing field, then attaches. Only the current control therefore reaches the handlers, and
 * reassigning the same instance leaves one subscription. Every accessor is marked Synchronized, so
 * all of them take the same form-instance monitor, which serializes reads and swaps across these
 * properties.
 */
using System.Runtime.CompilerServices;
using System.Windows.Forms;

namespace DalvaNix
{
    public partial class AddSchedule : Form
    {
        /// <summary>
        /// Wraps _Thu1 so that Thu1_CheckedChanged follows whichever CheckBox is assigned. Writing
        /// _Thu1 directly skips this wiring: the handler would stay on the previous box or never be
        /// attached to the new one.
        /// </summary>
        internal CheckBox Thu1
        {
            // Synchronized on an instance accessor locks the form object itself. This read
            // therefore waits while any setter in this file runs on another thread, and any other
            // code that locks on the form contends with it.
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _Thu1;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                // The field can be null here, for instance after null was assigned, and then
                // nothing is detached. Otherwise the old box loses its subscription before the
                // field is overwritten, because once replaced it could no longer be reached to
                // remove the handler.
                if (_Thu1 != null)
                {
                    _Thu1.CheckedChanged -= Thu1_CheckedChanged;
                }

                _Thu1 = value;
                if (_Thu1 != null)
                {
                    // Trace: Thu1 = boxA attaches to boxA. Thu1 = boxB then detaches from boxA and
                    // attaches to boxB, so toggling boxA afterwards no longer calls
                    // Thu1_CheckedChanged.
                    _Thu1.CheckedChanged += Thu1_CheckedChanged;
                }
            }
        }

        /// <summary>
        /// Routes CheckedChanged of the assigned box to Sat1_CheckedChanged. Reassigning the box
        /// already held is harmless, because the removal runs before the addition.
        /// </summary>
        internal CheckBox Sat1
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _Sat1;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_Sat1 != null)
                {
                    // Removing a delegate that is not subscribed is a no-op, so this line does not
                    // throw even if the box was never wired through this setter.
                    _Sat1.CheckedChanged -= Sat1_CheckedChanged;
                }

                _Sat1 = value;
                if (_Sat1 != null)
                {
                    // Example: assigning Sat1 = box twice in a row removes and then adds on the
                    // same box, leaving exactly one subscription. Without the removal, the handler
                    // would run twice for every change of Checked.
                    _Sat1.CheckedChanged += Sat1_CheckedChanged;
                }
            }
        }

        /// <summary>
        /// Holds the Hol1 CheckBox and keeps Hol1_CheckedChanged attached only to it. Assigning
        /// null is accepted and simply unhooks the previous box.
        /// </summary>
        internal CheckBox Hol1
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _Hol1;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_Hol1 != null)
                {
                    _Hol1.CheckedChanged -= Hol1_CheckedChanged;
                }

                // When value is null, the field becomes null and the next check is false, so no
                // handler is attached. The getter then returns null until another box is set, and
                // callers reading Hol1 must allow for that.
                _Hol1 = value;
                if (_Hol1 != null)
                {
                    _Hol1.CheckedChanged += Hol1_CheckedChanged;
                }
            }
        }

        /// <summary>
        /// TextBox property that moves two subscriptions at once, LostFocus to End2_LostFocus and
        /// KeyPress to End2_KeyPress1, from the old box to the new one.
        /// </summary>
        internal TextBox End2
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _End2;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_End2 != null)
                {
                    // Both events are removed before the field changes. Removing only one would
                    // leave the old box still delivering the other event to this form.
                    _End2.LostFocus -= End2_LostFocus;
                    _End2.KeyPress -= End2_KeyPress1;
                }

                _End2 = value;
                if (_End2 != null)
                {
                    // Attachment order matters only within each event's own invocation list.
                    // LostFocus and KeyPress are separate events, so the order of these two lines
                    // has no effect on either.
                    _End2.LostFocus += End2_LostFocus;
                    _End2.KeyPress += End2_KeyPress1;
                }
            }
        }

        /// <summary>
        /// Pairs with End2: the same two events go to Start2_LostFocus and Start2_KeyPress1, using
        /// the same detach, store and attach sequence.
        /// </summary>
        internal TextBox Start2
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _Start2;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_Start2 != null)
                {
                    _Start2.LostFocus -= Start2_LostFocus;
                    _Start2.KeyPress -= Start2_KeyPress1;
                }

                // The getter shares this monitor, so it cannot run in the middle of a swap. A
                // reader on another thread sees either the previous box or the new one, never a
                // state between them.
                _Start2 = value;
                if (_Start2 != null)
                {
                    _Start2.LostFocus += Start2_LostFocus;
                    _Start2.KeyPress += Start2_KeyPress1;
                }
            }
        }

        /// <summary>
        /// Keeps Fri2_CheckedChanged bound to the current Fri2 box. The event fires when the
        /// Checked value actually changes, not on an action that leaves it unchanged.
        /// </summary>
        internal CheckBox Fri2
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _Fri2;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_Fri2 != null)
                {
                    _Fri2.CheckedChanged -= Fri2_CheckedChanged;
                }

                _Fri2 = value;
                if (_Fri2 != null)
                {
                    _Fri2.CheckedChanged += Fri2_CheckedChanged;
                }
            }
        }

        /// <summary>
        /// The getter returns whatever the last setter call stored, including null.
        /// </summary>
        internal CheckBox Sun2
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _Sun2;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_Sun2 != null)
                {
                    _Sun2.CheckedChanged -= Sun2_CheckedChanged;
                }

                _Sun2 = value;
                if (_Sun2 != null)
                {
                    _Sun2.CheckedChanged += Sun2_CheckedChanged;
                }
            }
        }

        /// <summary>
        /// A box also assigned to another property in this file gets a separate CheckedChanged
        /// subscription from each property. Each setter adds and removes only its own handler.
        /// </summary>
        internal CheckBox Mon2
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _Mon2;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_Mon2 != null)
                {
                    _Mon2.CheckedChanged -= Mon2_CheckedChanged;
                }

                _Mon2 = value;
                if (_Mon2 != null)
                {
                    _Mon2.CheckedChanged += Mon2_CheckedChanged;
                }
            }
        }

        /// <summary>
        /// The setter changes only the Tue2_CheckedChanged subscription. It leaves the replaced
        /// box's parent, position and Checked value untouched.
        /// </summary>
        internal CheckBox Tue2
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _Tue2;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_Tue2 != null)
                {
                    _Tue2.CheckedChanged -= Tue2_CheckedChanged;
                }

                _Tue2 = value;
                if (_Tue2 != null)
                {
                    _Tue2.CheckedChanged += Tue2_CheckedChanged;
                }
            }
        }

        /// <summary>
        /// Wed2_CheckedChanged is raised whenever Checked changes on the held box, whether the user
        /// clicked it or code set Checked.
        /// </summary>
        internal CheckBox Wed2
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _Wed2;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_Wed2 != null)
                {
                    _Wed2.CheckedChanged -= Wed2_CheckedChanged;
                }

                _Wed2 = value;
                if (_Wed2 != null)
                {
                    _Wed2.CheckedChanged += Wed2_CheckedChanged;
                }
            }
        }

        /// <summary>
        /// Thu2 is independent of Thu1: each has its own field and handler, so assigning one never
        /// touches the other's subscription.
        /// </summary>
        internal CheckBox Thu2
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _Thu2;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_Thu2 != null)
                {
                    _Thu2.CheckedChanged -= Thu2_CheckedChanged;
                }

                _Thu2 = value;
                if (_Thu2 != null)
                {
                    _Thu2.CheckedChanged += Thu2_CheckedChanged;
                }
            }
        }

        /// <summary>
        /// Trace for null then a box: Sat2 = null detaches from the old box and stores null. A
        /// later Sat2 = box finds the field null, skips removal, and attaches once.
        /// </summary>
        internal CheckBox Sat2
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _Sat2;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_Sat2 != null)
                {
                    _Sat2.CheckedChanged -= Sat2_CheckedChanged;
                }

                _Sat2 = value;
                if (_Sat2 != null)
                {
                    _Sat2.CheckedChanged += Sat2_CheckedChanged;
                }
            }
        }

        /// <summary>
        /// Follows the Hol1 pattern for Hol2_CheckedChanged, with the same behaviour for null and
        /// for the same instance assigned twice.
        /// </summary>
        internal CheckBox Hol2
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _Hol2;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_Hol2 != null)
                {
                    _Hol2.CheckedChanged -= Hol2_CheckedChanged;
                }

                _Hol2 = value;
                if (_Hol2 != null)
                {
                    _Hol2.CheckedChanged += Hol2_CheckedChanged;
                }
            }
        }

        /// <summary>
        /// Routes LostFocus to End3_LostFocus and KeyPress to End3_KeyPress1. LostFocus is raised
        /// when the box gives up input focus, for example when the user tabs or clicks away.
        /// </summary>
        internal TextBox End3
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _End3;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_End3 != null)
                {
                    // KeyPress is removed alongside LostFocus. Any event added to this removal
                    // block needs a matching addition below, or the old and new boxes end up wired
                    // differently.
                    _End3.LostFocus -= End3_LostFocus;
                    _End3.KeyPress -= End3_KeyPress1;
                }

                _End3 = value;
                if (_End3 != null)
                {
                    _End3.LostFocus += End3_LostFocus;
                    _End3.KeyPress += End3_KeyPress1;
                }
            }
        }

        /// <summary>
        /// Counterpart of End3, using Start3_LostFocus and Start3_KeyPress1. Each TextBox property
        /// is wired on its own, so replacing one never affects the other.
        /// </summary>
        internal TextBox Start3
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _Start3;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_Start3 != null)
                {
                    _Start3.LostFocus -= Start3_LostFocus;
                    _Start3.KeyPress -= Start3_KeyPress1;
                }

                // Assigning the same TextBox again removes and re-adds both handlers, leaving one
                // subscription per event rather than two.
                _Start3 = value;
                if (_Start3 != null)
                {
                    _Start3.LostFocus += Start3_LostFocus;
                    _Start3.KeyPress += Start3_KeyPress1;
                }
            }
        }

        /// <summary>
        /// Same detach, store and attach order as Fri2, but bound to Fri3_CheckedChanged, so the
        /// two boxes report through different handlers.
        /// </summary>
        internal CheckBox Fri3
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _Fri3;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_Fri3 != null)
                {
                    _Fri3.CheckedChanged -= Fri3_CheckedChanged;
                }

                _Fri3 = value;
                if (_Fri3 != null)
                {
                    _Fri3.CheckedChanged += Fri3_CheckedChanged;
                }
            }
        }

        /// <summary>
        /// The getter holds the form monitor only while it reads the field. Another thread can
        /// replace the box right after, so the returned reference may already be stale when used.
        /// </summary>
        internal CheckBox Sun3
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _Sun3;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_Sun3 != null)
                {
                    _Sun3.CheckedChanged -= Sun3_CheckedChanged;
                }

                _Sun3 = value;
                if (_Sun3 != null)
                {
                    _Sun3.CheckedChanged += Sun3_CheckedChanged;
                }
            }
        }

        /// <summary>
        /// Moves Mon3_CheckedChanged from the old box to the new one. The lock is reentrant on the
        /// same thread, so nested calls to these accessors from one thread do not deadlock.
        /// </summary>
        internal CheckBox Mon3
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _Mon3;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_Mon3 != null)
                {
                    _Mon3.CheckedChanged -= Mon3_CheckedChanged;
                }

                _Mon3 = value;
                if (_Mon3 != null)
                {
                    _Mon3.CheckedChanged += Mon3_CheckedChanged;
                }
            }
        }

        /// <summary>
        /// Keeps Tue3_CheckedChanged on the current Tue3 box only. A box dropped from this property
        /// keeps no handler from it.
        /// </summary>
        internal CheckBox Tue3
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _Tue3;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_Tue3 != null)
                {
                    _Tue3.CheckedChanged -= Tue3_CheckedChanged;
                }

                _Tue3 = value;
                if (_Tue3 != null)
                {
                    _Tue3.CheckedChanged += Tue3_CheckedChanged;
                }
            }
        }

        /// <summary>
        /// Wed3_CheckedChanged receives the held box as sender, which lets the handler tell the
        /// event source apart if it compares against Wed3.
        /// </summary>
        internal CheckBox Wed3
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _Wed3;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_Wed3 != null)
                {
                    _Wed3.CheckedChanged -= Wed3_CheckedChanged;
                }

                _Wed3 = value;
                if (_Wed3 != null)
                {
                    _Wed3.CheckedChanged += Wed3_CheckedChanged;
                }
            }
        }

        /// <summary>
        /// Thu3 follows the same null-tolerant swap as every other CheckBox property here, bound to
        /// Thu3_CheckedChanged.
        /// </summary>
        internal CheckBox Thu3
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _Thu3;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_Thu3 != null)
                {
                    _Thu3.CheckedChanged -= Thu3_CheckedChanged;
                }

                // The field is written while the monitor is still held, before the new
                // subscription exists. No CheckedChanged from the new box reaches the handler
                // until the addition below runs.
                _Thu3 = value;
                if (_Thu3 != null)
                {
                    _Thu3.CheckedChanged += Thu3_CheckedChanged;
                }
            }
        }

        /// <summary>
        /// Sat3's setter detaches Sat3_CheckedChanged from the old box first, so replacing the box
        /// never leaves two boxes feeding one handler through this property.
        /// </summary>
        internal CheckBox Sat3
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _Sat3;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_Sat3 != null)
                {
                    _Sat3.CheckedChanged -= Sat3_CheckedChanged;
                }

                _Sat3 = value;
                if (_Sat3 != null)
                {
                    _Sat3.CheckedChanged += Sat3_CheckedChanged;
                }
            }
        }

        /// <summary>
        /// Binds Hol3_CheckedChanged to the box assigned here. Setting null unhooks the old box and
        /// leaves the property empty.
        /// </summary>
        internal CheckBox Hol3
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _Hol3;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_Hol3 != null)
                {
                    _Hol3.CheckedChanged -= Hol3_CheckedChanged;
                }

                _Hol3 = value;
                if (_Hol3 != null)
                {
                    _Hol3.CheckedChanged += Hol3_CheckedChanged;
                }
            }
        }

        /// <summary>
        /// Moves End4_LostFocus and End4_KeyPress1 together. Both handlers are always attached or
        /// detached as a pair by this setter.
        /// </summary>
        internal TextBox End4
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _End4;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_End4 != null)
                {
                    // Runs only when a box was held, so the first non-null assignment after a null
                    // skips straight to storing and attaching.
                    _End4.LostFocus -= End4_LostFocus;
                    _End4.KeyPress -= End4_KeyPress1;
                }

                _End4 = value;
                if (_End4 != null)
                {
                    _End4.LostFocus += End4_LostFocus;
                    _End4.KeyPress += End4_KeyPress1;
                }
            }
        }

        /// <summary>
        /// Counterpart of End4 for Start4_LostFocus and Start4_KeyPress1, with the same two-event
        /// swap.
        /// </summary>
        internal TextBox Start4
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _Start4;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_Start4 != null)
                {
                    _Start4.LostFocus -= Start4_LostFocus;
                    _Start4.KeyPress -= Start4_KeyPress1;
                }

                // Trace: Start4 = boxA, then Start4 = boxB. Typing in boxA afterwards no longer
                // raises Start4_KeyPress1, while typing in boxB does.
                _Start4 = value;
                if (_Start4 != null)
                {
                    _Start4.LostFocus += Start4_LostFocus;
                    _Start4.KeyPress += Start4_KeyPress1;
                }
            }
        }

        /// <summary>
        /// Keeps Fri4_CheckedChanged attached only to the current Fri4 box, via the same remove,
        /// store, add order.
        /// </summary>
        internal CheckBox Fri4
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _Fri4;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_Fri4 != null)
                {
                    _Fri4.CheckedChanged -= Fri4_CheckedChanged;
                }

                _Fri4 = value;
                if (_Fri4 != null)
                {
                    _Fri4.CheckedChanged += Fri4_CheckedChanged;
                }
            }
        }

        /// <summary>
        /// Sun4_CheckedChanged follows the box across reassignments. Reading Sun4 blocks while any
        /// setter here runs on another thread.
        /// </summary>
        internal CheckBox Sun4
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _Sun4;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_Sun4 != null)
                {
                    _Sun4.CheckedChanged -= Sun4_CheckedChanged;
                }

                _Sun4 = value;
                if (_Sun4 != null)
                {
                    _Sun4.CheckedChanged += Sun4_CheckedChanged;
                }
            }
        }

        /// <summary>
        /// Same swap as the other CheckBox properties, bound to Mon4_CheckedChanged.
        /// </summary>
        internal CheckBox Mon4
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _Mon4;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_Mon4 != null)
                {
                    _Mon4.CheckedChanged -= Mon4_CheckedChanged;
                }

                _Mon4 = value;
                if (_Mon4 != null)
                {
                    _Mon4.CheckedChanged += Mon4_CheckedChanged;
                }
            }
        }

        /// <summary>
        /// Tue4_CheckedChanged is removed from the old box before the field changes, because
        /// afterwards the old reference is gone and the subscription could not be removed.
        /// </summary>
        internal CheckBox Tue4
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _Tue4;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_Tue4 != null)
                {
                    _Tue4.CheckedChanged -= Tue4_CheckedChanged;
                }

                _Tue4 = value;
                if (_Tue4 != null)
                {
                    _Tue4.CheckedChanged += Tue4_CheckedChanged;
                }
            }
        }

        /// <summary>
        /// Wed4 uses Wed4_CheckedChanged; assigning the same box twice still yields a single call
        /// per change of Checked.
        /// </summary>
        internal CheckBox Wed4
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _Wed4;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_Wed4 != null)
                {
                    _Wed4.CheckedChanged -= Wed4_CheckedChanged;
                }

                _Wed4 = value;
                if (_Wed4 != null)
                {
                    _Wed4.CheckedChanged += Wed4_CheckedChanged;
                }
            }
        }

        /// <summary>
        /// Thu4 routes to Thu4_CheckedChanged. The null checks let both the old and the new value
        /// be null without throwing.
        /// </summary>
        internal CheckBox Thu4
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _Thu4;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_Thu4 != null)
                {
                    _Thu4.CheckedChanged -= Thu4_CheckedChanged;
                }

                _Thu4 = value;
                if (_Thu4 != null)
                {
                    _Thu4.CheckedChanged += Thu4_CheckedChanged;
                }
            }
        }

        /// <summary>
        /// Sat4 routes to Sat4_CheckedChanged under the same form-wide lock as the other accessors.
        /// </summary>
        internal CheckBox Sat4
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _Sat4;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_Sat4 != null)
                {
                    _Sat4.CheckedChanged -= Sat4_CheckedChanged;
                }

                _Sat4 = value;
                if (_Sat4 != null)
                {
                    _Sat4.CheckedChanged += Sat4_CheckedChanged;
                }
            }
        }

        /// <summary>
        /// Hol4 routes to Hol4_CheckedChanged. Null clears the subscription and the property alike.
        /// </summary>
        internal CheckBox Hol4
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _Hol4;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_Hol4 != null)
                {
                    _Hol4.CheckedChanged -= Hol4_CheckedChanged;
                }

                _Hol4 = value;
                if (_Hol4 != null)
                {
                    _Hol4.CheckedChanged += Hol4_CheckedChanged;
                }
            }
        }

        /// <summary>
        /// Moves End5_LostFocus and End5_KeyPress1 from the old box to the new one.
        /// </summary>
        internal TextBox End5
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _End5;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_End5 != null)
                {
                    _End5.LostFocus -= End5_LostFocus;
                    _End5.KeyPress -= End5_KeyPress1;
                }

                // Between the removal and this store, the old box is already unhooked. No event
                // from either box reaches the handlers until the additions below.
                _End5 = value;
                if (_End5 != null)
                {
                    _End5.LostFocus += End5_LostFocus;
                    _End5.KeyPress += End5_KeyPress1;
                }
            }
        }

        /// <summary>
        /// Counterpart of End5 for Start5_LostFocus and Start5_KeyPress1.
        /// </summary>
        internal TextBox Start5
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _Start5;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_Start5 != null)
                {
                    _Start5.LostFocus -= Start5_LostFocus;
                    _Start5.KeyPress -= Start5_KeyPress1;
                }

                _Start5 = value;
                if (_Start5 != null)
                {
                    _Start5.LostFocus += Start5_LostFocus;
                    _Start5.KeyPress += Start5_KeyPress1;
                }
            }
        }

        /// <summary>
        /// Fri5 routes to Fri5_CheckedChanged using the same detach, store and attach order.
        /// </summary>
        internal CheckBox Fri5
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _Fri5;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_Fri5 != null)
                {
                    _Fri5.CheckedChanged -= Fri5_CheckedChanged;
                }

                _Fri5 = value;
                if (_Fri5 != null)
                {
                    _Fri5.CheckedChanged += Fri5_CheckedChanged;
                }
            }
        }

        /// <summary>
        /// Sun5 routes to Sun5_CheckedChanged. Reassigning the held box leaves one subscription.
        /// </summary>
        internal CheckBox Sun5
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _Sun5;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_Sun5 != null)
                {
                    _Sun5.CheckedChanged -= Sun5_CheckedChanged;
                }

                _Sun5 = value;
                if (_Sun5 != null)
                {
                    _Sun5.CheckedChanged += Sun5_CheckedChanged;
                }
            }
        }

        /// <summary>
        /// Mon5 routes to Mon5_CheckedChanged. The getter returns null after null was assigned.
        /// </summary>
        internal CheckBox Mon5
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _Mon5;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_Mon5 != null)
                {
                    _Mon5.CheckedChanged -= Mon5_CheckedChanged;
                }

                _Mon5 = value;
                if (_Mon5 != null)
                {
                    _Mon5.CheckedChanged += Mon5_CheckedChanged;
                }
            }
        }

        /// <summary>
        /// Tue5 routes to Tue5_CheckedChanged and drops it from any box it replaces.
        /// </summary>
        internal CheckBox Tue5
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _Tue5;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_Tue5 != null)
                {
                    _Tue5.CheckedChanged -= Tue5_CheckedChanged;
                }

                _Tue5 = value;
                if (_Tue5 != null)
                {
                    _Tue5.CheckedChanged += Tue5_CheckedChanged;
                }
            }
        }

        /// <summary>
        /// Wed5 routes to Wed5_CheckedChanged, raised on any change of Checked, including changes
        /// made from code.
        /// </summary>
        internal CheckBox Wed5
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _Wed5;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_Wed5 != null)
                {
                    _Wed5.CheckedChanged -= Wed5_CheckedChanged;
                }

                _Wed5 = value;
                if (_Wed5 != null)
                {
                    _Wed5.CheckedChanged += Wed5_CheckedChanged;
                }
            }
        }

        /// <summary>
        /// Thu5 routes to Thu5_CheckedChanged and is independent of the other Thu properties.
        /// </summary>
        internal CheckBox Thu5
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _Thu5;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_Thu5 != null)
                {
                    _Thu5.CheckedChanged -= Thu5_CheckedChanged;
                }

                _Thu5 = value;
                if (_Thu5 != null)
                {
                    _Thu5.CheckedChanged += Thu5_CheckedChanged;
                }
            }
        }

        /// <summary>
        /// Sat5 routes to Sat5_CheckedChanged under the shared form monitor.
        /// </summary>
        internal CheckBox Sat5
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _Sat5;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_Sat5 != null)
                {
                    _Sat5.CheckedChanged -= Sat5_CheckedChanged;
                }

                _Sat5 = value;
                if (_Sat5 != null)
                {
                    _Sat5.CheckedChanged += Sat5_CheckedChanged;
                }
            }
        }

        /// <summary>
        /// Hol5 routes to Hol5_CheckedChanged. Assigning null unhooks the previous box.
        /// </summary>
        internal CheckBox Hol5
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _Hol5;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_Hol5 != null)
                {
                    _Hol5.CheckedChanged -= Hol5_CheckedChanged;
                }

                _Hol5 = value;
                if (_Hol5 != null)
                {
                    _Hol5.CheckedChanged += Hol5_CheckedChanged;
                }
            }
        }

        /// <summary>
        /// Moves End6_LostFocus and End6_KeyPress1 with the same two-event swap as the other
        /// TextBox properties.
        /// </summary>
        internal TextBox End6
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _End6;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                // Skipped when no box is held. Otherwise both End6 handlers are removed before the
                // old box is dropped.
                if (_End6 != null)
                {
                    _End6.LostFocus -= End6_LostFocus;
                    _End6.KeyPress -= End6_KeyPress1;
                }

                _End6 = value;
                if (_End6 != null)
                {
                    _End6.LostFocus += End6_LostFocus;
                    // KeyPress is attached last. Until the setter returns, the lock keeps other
                    // threads from reading End6 while only one of the two handlers is attached.
                    _End6.KeyPress += End6_KeyPress1;
                }
            }
        }
    }
}
