/*
 * Exposes the form's text-box and check-box controls through properties that keep each control's
 * event subscriptions tied to whichever instance currently sits in its backing field. Every setter
 * first unsubscribes the form's handlers from the old control, then stores the new one, then
 * subscribes the handlers to it. Replacing or clearing a control therefore moves the wiring
 * instead of duplicating it or leaving it on a control the form no longer returns. Check boxes
 * route CheckedChanged to their matching handler, and text boxes route both LostFocus and
 * KeyPress. All getters and setters are marked Synchronized, so they lock on the form instance and
 * cannot interleave with one another.
 */
using System.Runtime.CompilerServices;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace DalvaNix
{
    public partial class EditSchedule : Form
    {
        /// <summary>
        /// Wraps _Thu1. Reading it only returns the field. Assigning it moves the
        /// Thu1_CheckedChanged subscription from the previous check box to the new one.
        /// </summary>
        internal CheckBox Thu1
        {
            // Synchronized on an instance accessor locks the form object itself. This read waits
            // while any other synchronized accessor on the form is mid-swap, so it never sees a
            // half-finished assignment.
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _Thu1;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                // Skips the unsubscribe while the field is still null, as it is on first
                // assignment. Dereferencing null here to remove the handler would throw a
                // NullReferenceException.
                if (_Thu1 != null)
                {
                    _Thu1.CheckedChanged -= Thu1_CheckedChanged;
                }

                // The field is stored between the detach and the attach. If the same check box is
                // assigned again, the -= then += leaves exactly one subscription rather than two,
                // so Thu1_CheckedChanged runs once per change.
                _Thu1 = value;
                // Assigning null ends after this check with the old control detached and nothing
                // attached. That is how the field is cleared without leaving the handler wired to
                // a discarded check box.
                if (_Thu1 != null)
                {
                    _Thu1.CheckedChanged += Thu1_CheckedChanged;
                }
            }
        }

        /// <summary>
        /// Wraps _Sat1 with Sat1_CheckedChanged. CheckedChanged fires when Checked is set from code
        /// as well as by a click, so the handler runs for both kinds of toggle on whichever box is
        /// currently assigned.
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
                    // Unsubscribing before the field is overwritten keeps a replaced check box
                    // from still calling Sat1_CheckedChanged after this property stops returning
                    // it.
                    _Sat1.CheckedChanged -= Sat1_CheckedChanged;
                }

                _Sat1 = value;
                if (_Sat1 != null)
                {
                    _Sat1.CheckedChanged += Sat1_CheckedChanged;
                }
            }
        }

        /// <summary>
        /// Wraps _Hol1. The getter returns whatever was last assigned, including null, so a read
        /// before the first assignment yields null rather than throwing.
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

                // After this store, Hol1 and the subscription agree: the only check box raising
                // Hol1_CheckedChanged through this property is the one now held in _Hol1.
                _Hol1 = value;
                if (_Hol1 != null)
                {
                    _Hol1.CheckedChanged += Hol1_CheckedChanged;
                }
            }
        }

        /// <summary>
        /// This is the first text-box accessor in the file. Unlike the check boxes, it wires two
        /// events: LostFocus to End2_LostFocus and KeyPress to End2_KeyPress1. Both move together
        /// when the control is replaced.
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
                    // The two handlers are removed from the old text box as a pair. Detaching only
                    // one would leave the other firing from a control this property no longer
                    // returns.
                    _End2.LostFocus -= End2_LostFocus;
                    _End2.KeyPress -= End2_KeyPress1;
                }

                _End2 = value;
                if (_End2 != null)
                {
                    // Example: assigning box A and then box B leaves A with neither handler. B
                    // ends up with one LostFocus and one KeyPress subscription.
                    _End2.LostFocus += End2_LostFocus;
                    _End2.KeyPress += End2_KeyPress1;
                }
            }
        }

        /// <summary>
        /// Mirrors End2 for _Start2, wiring LostFocus to Start2_LostFocus and KeyPress to
        /// Start2_KeyPress1. Its subscriptions are separate from End2's, so either text box can be
        /// replaced without touching the other.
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
                    // Unhooks both events from the outgoing text box before the field changes,
                    // under the form lock taken by the Synchronized setter.
                    _Start2.LostFocus -= Start2_LostFocus;
                    _Start2.KeyPress -= Start2_KeyPress1;
                }

                _Start2 = value;
                if (_Start2 != null)
                {
                    _Start2.LostFocus += Start2_LostFocus;
                    _Start2.KeyPress += Start2_KeyPress1;
                }
            }
        }

        /// <summary>
        /// Wraps _Fri2 and subscribes Fri2_CheckedChanged, using the same detach, store, attach
        /// order as every check-box property here.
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
        /// Wraps _Sun2. Setting the same instance twice is harmless because the removal runs first,
        /// so Sun2_CheckedChanged is never attached twice to one box.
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

                // Until this line runs, the getter would still return the old box. The lock keeps
                // other synchronized readers from observing the gap between detach and store.
                _Sun2 = value;
                if (_Sun2 != null)
                {
                    _Sun2.CheckedChanged += Sun2_CheckedChanged;
                }
            }
        }

        /// <summary>
        /// Wraps _Mon2 and Mon2_CheckedChanged. A null assignment detaches the old box and leaves
        /// Mon2 returning null.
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
        /// Wraps _Tue2. Only the check box currently stored here can raise Tue2_CheckedChanged
        /// through this wiring, because each replacement unsubscribes the previous one.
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
        /// Wraps _Wed2 and moves Wed2_CheckedChanged with the control. The getter and setter share
        /// the form-wide lock, so a read never overlaps an in-progress swap.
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

                // With value null, this store clears the field, and the following check leaves
                // Wed2_CheckedChanged unattached.
                _Wed2 = value;
                if (_Wed2 != null)
                {
                    _Wed2.CheckedChanged += Wed2_CheckedChanged;
                }
            }
        }

        /// <summary>
        /// Wraps _Thu2. Its handler, Thu2_CheckedChanged, is distinct from Thu1_CheckedChanged, so
        /// each numbered box reports through its own method.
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
        /// Wraps _Sat2 with Sat2_CheckedChanged. The -= on the old box comes first so that box
        /// stops notifying the form as soon as it is replaced.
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
        /// Wraps _Hol2. Assigning it resubscribes Hol2_CheckedChanged on the incoming box and drops
        /// it from the outgoing one.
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

                // Example: Hol2 = boxX then Hol2 = null leaves boxX with no Hol2_CheckedChanged
                // handler and the field null.
                _Hol2 = value;
                if (_Hol2 != null)
                {
                    _Hol2.CheckedChanged += Hol2_CheckedChanged;
                }
            }
        }

        /// <summary>
        /// Text-box accessor for _End3, pairing LostFocus with End3_LostFocus and KeyPress with
        /// End3_KeyPress1. Both pairs are detached and attached together on each assignment.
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
                    // The old text box must lose both subscriptions here. Otherwise, typing into
                    // or leaving a replaced box would still run End3's handlers.
                    _End3.LostFocus -= End3_LostFocus;
                    _End3.KeyPress -= End3_KeyPress1;
                }

                _End3 = value;
                if (_End3 != null)
                {
                    // Attaching only after the store means the handlers are never connected to a
                    // control that the getter does not yet return.
                    _End3.LostFocus += End3_LostFocus;
                    _End3.KeyPress += End3_KeyPress1;
                }
            }
        }

        /// <summary>
        /// Text-box accessor for _Start3 with Start3_LostFocus and Start3_KeyPress1. As with the
        /// other Start properties, it is wired independently of the End property of the same
        /// number.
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

                // Storing null here leaves the form with no LostFocus or KeyPress hook for Start3
                // until a new text box is assigned.
                _Start3 = value;
                if (_Start3 != null)
                {
                    _Start3.LostFocus += Start3_LostFocus;
                    _Start3.KeyPress += Start3_KeyPress1;
                }
            }
        }

        /// <summary>
        /// Wraps _Fri3 and subscribes Fri3_CheckedChanged to the current box only.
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
        /// Wraps _Sun3. Re-assigning the same box nets one subscription, because the preceding -=
        /// removes the existing one before += adds it back.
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
        /// Wraps _Mon3 and Mon3_CheckedChanged. A null value is allowed and simply detaches the
        /// previous box.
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
        /// Wraps _Tue3. The Synchronized attribute serializes this setter with every other
        /// synchronized accessor on the form, not just with Tue3's getter.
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
        /// Wraps _Wed3 and moves Wed3_CheckedChanged along with the control on each assignment.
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

                // The field switches to the new box only after the old one is unhooked, so no
                // event from the old box reaches Wed3_CheckedChanged afterward.
                _Wed3 = value;
                if (_Wed3 != null)
                {
                    _Wed3.CheckedChanged += Wed3_CheckedChanged;
                }
            }
        }

        /// <summary>
        /// Wraps _Thu3 and keeps Thu3_CheckedChanged attached to exactly the box the getter
        /// returns.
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

                _Thu3 = value;
                if (_Thu3 != null)
                {
                    _Thu3.CheckedChanged += Thu3_CheckedChanged;
                }
            }
        }

        /// <summary>
        /// Wraps _Sat3. CheckedChanged on the assigned box, whether raised by a click or by code
        /// setting Checked, calls Sat3_CheckedChanged.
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
        /// Wraps _Hol3. Its swap follows the same three steps as the other check boxes: detach if
        /// present, store, then attach if non-null.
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
        /// Text-box accessor for _End4. It moves both End4_LostFocus and End4_KeyPress1 with the
        /// control, so the two handlers always belong to the same text box.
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
                    // Removing a handler from an event it is not subscribed to has no effect.
                    // Removal is still done before the swap so that the old box's existing
                    // subscriptions are cleared.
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
        /// Text-box accessor for _Start4, wiring Start4_LostFocus and Start4_KeyPress1 onto the
        /// current text box.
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

                // Example: Start4 = boxA twice gives boxA one LostFocus and one KeyPress
                // subscription, because each assignment removes them before re-adding.
                _Start4 = value;
                if (_Start4 != null)
                {
                    _Start4.LostFocus += Start4_LostFocus;
                    _Start4.KeyPress += Start4_KeyPress1;
                }
            }
        }

        /// <summary>
        /// Wraps _Fri4 and subscribes Fri4_CheckedChanged to the box held in the field.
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
        /// Wraps _Sun4. Setting it to null detaches Sun4_CheckedChanged and leaves the getter
        /// returning null.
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
        /// Wraps _Mon4. Since the getter also takes the form lock, a caller reading Mon4 from
        /// another thread waits until any running swap has attached the new handler.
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
        /// Wraps _Tue4 and moves Tue4_CheckedChanged with the control.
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
        /// Wraps _Wed4. The box stored last is the only one whose CheckedChanged this property has
        /// wired to Wed4_CheckedChanged.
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
        /// Wraps _Thu4 with the detach, store, attach sequence, subscribing Thu4_CheckedChanged.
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
        /// Wraps _Sat4. Unhooking the outgoing box first means a stale box cannot keep driving
        /// Sat4_CheckedChanged.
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
        /// Wraps _Hol4 and rewires Hol4_CheckedChanged whenever a different box, or null, is
        /// assigned.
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
        /// Text-box accessor for _End5. On every assignment it keeps End5_LostFocus and
        /// End5_KeyPress1 together on the current control.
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

                // Between the removals above and the additions below, neither End5 handler is
                // attached to any text box.
                _End5 = value;
                if (_End5 != null)
                {
                    _End5.LostFocus += End5_LostFocus;
                    _End5.KeyPress += End5_KeyPress1;
                }
            }
        }

        /// <summary>
        /// Text-box accessor for _Start5, moving Start5_LostFocus and Start5_KeyPress1 with the
        /// control.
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
        /// Wraps _Fri5 and subscribes Fri5_CheckedChanged to the current box.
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
        /// Wraps _Sun5. Null-safe on both sides: it skips the removal when nothing was stored and
        /// skips the attach when null is assigned.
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
        /// Wraps _Mon5 and Mon5_CheckedChanged using the same ordering as the other check boxes.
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
        /// Wraps _Tue5. Re-assigning the current box leaves Tue5_CheckedChanged subscribed exactly
        /// once.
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
        /// Wraps _Wed5 and keeps Wed5_CheckedChanged attached only to the stored box.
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
        /// Wraps _Thu5, moving Thu5_CheckedChanged from any previous box to the new one.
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
        /// Wraps _Sat5. Under the form lock, detaching the old box and attaching the new one happen
        /// as one step for other synchronized accessors.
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
        /// Wraps _Hol5 and rewires Hol5_CheckedChanged on each assignment.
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
        /// Text-box accessor for _End6, carrying End6_LostFocus and End6_KeyPress1 with the control
        /// in the same way as the other End properties.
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
                if (_End6 != null)
                {
                    // Both End6 handlers come off the old text box before it is replaced, so
                    // leaving or typing in that box no longer reaches them.
                    _End6.LostFocus -= End6_LostFocus;
                    _End6.KeyPress -= End6_KeyPress1;
                }

                _End6 = value;
                if (_End6 != null)
                {
                    // LostFocus and KeyPress are attached to the new text box only after it is
                    // stored, so the getter and the wiring refer to the same control once the
                    // setter returns.
                    _End6.LostFocus += End6_LostFocus;
                    _End6.KeyPress += End6_KeyPress1;
                }
            }
        }
    }
}
