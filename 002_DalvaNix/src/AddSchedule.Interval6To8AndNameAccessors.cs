/*
 * Holds the form's controls for intervals 6 to 8, plus the schedule name box and the cancel
 * button, in properties whose setters keep event subscriptions matched to whichever control is
 * currently stored. Every setter runs in the same order: detach the handlers from the control in
 * the backing field if there is one, store the new value, then attach the same handlers to it
 * unless it is null. Start and end text boxes get a KeyPress handler and a LostFocus handler. Each
 * interval's eight check boxes, Sunday through Saturday plus Hol, get a CheckedChanged handler.
 * The getters return the backing fields as they are.
 */
using System.Windows.Forms;

namespace DalvaNix
{
    public partial class AddSchedule : Form
    {


        /// <summary>
        /// Assigning a text box through this property is what connects Start6_LostFocus and
        /// Start6_KeyPress1 to it; writing _Start6 directly would store the box without wiring, and
        /// neither handler would run for it.
        /// </summary>
        internal TextBox Start6
        {
            get
            {
                return _Start6;
            }

            set
            {
                // On the first assignment _Start6 is still null, so there is nothing to detach;
                // without this check the -= on a null reference would throw a
                // NullReferenceException.
                if (_Start6 != null)
                {
                    // Detaching before the field is overwritten means the outgoing box no longer
                    // calls into this form, so typing in it or leaving it after it is swapped out
                    // has no effect here.
                    _Start6.LostFocus -= Start6_LostFocus;
                    _Start6.KeyPress -= Start6_KeyPress1;
                }

                // Null is accepted: the old box has just been detached and the block below is
                // skipped, which leaves the property empty and with no subscriptions at all.
                _Start6 = value;
                if (_Start6 != null)
                {
                    // Reassigning the same instance still ends with one subscription per handler:
                    // a box wired once loses LostFocus and KeyPress at the -= lines above and gets
                    // them back here, so each handler runs once per event, not twice.
                    _Start6.LostFocus += Start6_LostFocus;
                    _Start6.KeyPress += Start6_KeyPress1;
                }
            }
        }

        /// <summary>
        /// Check boxes only need CheckedChanged, which the control raises whenever Checked flips,
        /// whether from a user click or from code setting Checked.
        /// </summary>
        internal CheckBox Fri6
        {
            get
            {
                return _Fri6;
            }

            set
            {
                if (_Fri6 != null)
                {
                    // If a box was already stored, its handler comes off first, so a box replaced
                    // in this property stops calling Fri6_CheckedChanged.
                    _Fri6.CheckedChanged -= Fri6_CheckedChanged;
                }

                _Fri6 = value;
                if (_Fri6 != null)
                {
                    // Attaching after the field is set means that when Fri6_CheckedChanged runs,
                    // _Fri6 already refers to the box that raised the event.
                    _Fri6.CheckedChanged += Fri6_CheckedChanged;
                }
            }
        }

        /// <summary>
        /// Sun6 follows the Fri6 pattern exactly, with its own handler, so changing how one day
        /// reacts means editing only that day's handler and property.
        /// </summary>
        internal CheckBox Sun6
        {
            get
            {
                return _Sun6;
            }

            set
            {
                if (_Sun6 != null)
                {
                    _Sun6.CheckedChanged -= Sun6_CheckedChanged;
                }

                // Setting Sun6 to a different box moves the subscription rather than copying it,
                // because the old box was detached above and only the new one is attached below.
                _Sun6 = value;
                if (_Sun6 != null)
                {
                    _Sun6.CheckedChanged += Sun6_CheckedChanged;
                }
            }
        }

        internal CheckBox Mon6
        {
            get
            {
                return _Mon6;
            }

            set
            {
                if (_Mon6 != null)
                {
                    _Mon6.CheckedChanged -= Mon6_CheckedChanged;
                }

                _Mon6 = value;
                if (_Mon6 != null)
                {
                    _Mon6.CheckedChanged += Mon6_CheckedChanged;
                }
            }
        }

        internal CheckBox Tue6
        {
            get
            {
                return _Tue6;
            }

            set
            {
                if (_Tue6 != null)
                {
                    _Tue6.CheckedChanged -= Tue6_CheckedChanged;
                }

                _Tue6 = value;
                if (_Tue6 != null)
                {
                    _Tue6.CheckedChanged += Tue6_CheckedChanged;
                }
            }
        }

        internal CheckBox Wed6
        {
            get
            {
                return _Wed6;
            }

            set
            {
                if (_Wed6 != null)
                {
                    _Wed6.CheckedChanged -= Wed6_CheckedChanged;
                }

                _Wed6 = value;
                if (_Wed6 != null)
                {
                    _Wed6.CheckedChanged += Wed6_CheckedChanged;
                }
            }
        }

        internal CheckBox Thu6
        {
            get
            {
                return _Thu6;
            }

            set
            {
                if (_Thu6 != null)
                {
                    _Thu6.CheckedChanged -= Thu6_CheckedChanged;
                }

                _Thu6 = value;
                if (_Thu6 != null)
                {
                    _Thu6.CheckedChanged += Thu6_CheckedChanged;
                }
            }
        }

        internal CheckBox Sat6
        {
            get
            {
                return _Sat6;
            }

            set
            {
                if (_Sat6 != null)
                {
                    _Sat6.CheckedChanged -= Sat6_CheckedChanged;
                }

                _Sat6 = value;
                if (_Sat6 != null)
                {
                    _Sat6.CheckedChanged += Sat6_CheckedChanged;
                }
            }
        }

        /// <summary>
        /// Hol6 shares interval 6 with the seven day boxes and is wired the same way, through
        /// Hol6_CheckedChanged.
        /// </summary>
        internal CheckBox Hol6
        {
            get
            {
                return _Hol6;
            }

            set
            {
                if (_Hol6 != null)
                {
                    _Hol6.CheckedChanged -= Hol6_CheckedChanged;
                }

                _Hol6 = value;
                if (_Hol6 != null)
                {
                    _Hol6.CheckedChanged += Hol6_CheckedChanged;
                }
            }
        }

        /// <summary>
        /// The order in which End7 and Start7 are assigned does not matter, since each setter wires
        /// only its own box and touches no other field.
        /// </summary>
        internal TextBox End7
        {
            get
            {
                return _End7;
            }

            set
            {
                if (_End7 != null)
                {
                    // Both handlers come off the outgoing box together, so a replaced End7 neither
                    // reacts to keystrokes nor to losing focus.
                    _End7.LostFocus -= End7_LostFocus;
                    _End7.KeyPress -= End7_KeyPress1;
                }

                _End7 = value;
                if (_End7 != null)
                {
                    _End7.LostFocus += End7_LostFocus;
                    // End7_LostFocus and End7_KeyPress1 listen to different events, so adding them
                    // in this order does not affect when either one runs.
                    _End7.KeyPress += End7_KeyPress1;
                }
            }
        }

        internal TextBox Start7
        {
            get
            {
                return _Start7;
            }

            set
            {
                if (_Start7 != null)
                {
                    _Start7.LostFocus -= Start7_LostFocus;
                    // Start7 detaches Start7_KeyPress1 as well as Start7_LostFocus; leaving either
                    // one attached would let a replaced box keep reaching this form.
                    _Start7.KeyPress -= Start7_KeyPress1;
                }

                _Start7 = value;
                if (_Start7 != null)
                {
                    _Start7.LostFocus += Start7_LostFocus;
                    _Start7.KeyPress += Start7_KeyPress1;
                }
            }
        }

        /// <summary>
        /// Interval 7's check boxes repeat interval 6's wiring, each bound to its own handler with
        /// the 7 suffix, so a box assigned to Fri7 never triggers an interval 6 handler.
        /// </summary>
        internal CheckBox Fri7
        {
            get
            {
                return _Fri7;
            }

            set
            {
                if (_Fri7 != null)
                {
                    _Fri7.CheckedChanged -= Fri7_CheckedChanged;
                }

                _Fri7 = value;
                if (_Fri7 != null)
                {
                    _Fri7.CheckedChanged += Fri7_CheckedChanged;
                }
            }
        }

        internal CheckBox Sun7
        {
            get
            {
                return _Sun7;
            }

            set
            {
                if (_Sun7 != null)
                {
                    _Sun7.CheckedChanged -= Sun7_CheckedChanged;
                }

                _Sun7 = value;
                if (_Sun7 != null)
                {
                    _Sun7.CheckedChanged += Sun7_CheckedChanged;
                }
            }
        }

        internal CheckBox Mon7
        {
            get
            {
                return _Mon7;
            }

            set
            {
                if (_Mon7 != null)
                {
                    _Mon7.CheckedChanged -= Mon7_CheckedChanged;
                }

                _Mon7 = value;
                if (_Mon7 != null)
                {
                    _Mon7.CheckedChanged += Mon7_CheckedChanged;
                }
            }
        }

        internal CheckBox Tue7
        {
            get
            {
                return _Tue7;
            }

            set
            {
                if (_Tue7 != null)
                {
                    _Tue7.CheckedChanged -= Tue7_CheckedChanged;
                }

                _Tue7 = value;
                if (_Tue7 != null)
                {
                    _Tue7.CheckedChanged += Tue7_CheckedChanged;
                }
            }
        }

        internal CheckBox Wed7
        {
            get
            {
                return _Wed7;
            }

            set
            {
                if (_Wed7 != null)
                {
                    _Wed7.CheckedChanged -= Wed7_CheckedChanged;
                }

                _Wed7 = value;
                if (_Wed7 != null)
                {
                    _Wed7.CheckedChanged += Wed7_CheckedChanged;
                }
            }
        }

        internal CheckBox Thu7
        {
            get
            {
                return _Thu7;
            }

            set
            {
                if (_Thu7 != null)
                {
                    _Thu7.CheckedChanged -= Thu7_CheckedChanged;
                }

                _Thu7 = value;
                if (_Thu7 != null)
                {
                    _Thu7.CheckedChanged += Thu7_CheckedChanged;
                }
            }
        }

        internal CheckBox Sat7
        {
            get
            {
                return _Sat7;
            }

            set
            {
                if (_Sat7 != null)
                {
                    _Sat7.CheckedChanged -= Sat7_CheckedChanged;
                }

                _Sat7 = value;
                if (_Sat7 != null)
                {
                    _Sat7.CheckedChanged += Sat7_CheckedChanged;
                }
            }
        }

        /// <summary>
        /// Hol7 completes the eight check boxes for interval 7, with the same detach, assign,
        /// attach sequence as the others.
        /// </summary>
        internal CheckBox Hol7
        {
            get
            {
                return _Hol7;
            }

            set
            {
                if (_Hol7 != null)
                {
                    _Hol7.CheckedChanged -= Hol7_CheckedChanged;
                }

                _Hol7 = value;
                if (_Hol7 != null)
                {
                    _Hol7.CheckedChanged += Hol7_CheckedChanged;
                }
            }
        }

        /// <summary>
        /// End8 pairs End8_LostFocus with End8_KeyPress1 in the same way as the earlier end boxes.
        /// </summary>
        internal TextBox End8
        {
            get
            {
                return _End8;
            }

            set
            {
                if (_End8 != null)
                {
                    _End8.LostFocus -= End8_LostFocus;
                    _End8.KeyPress -= End8_KeyPress1;
                }

                _End8 = value;
                if (_End8 != null)
                {
                    _End8.LostFocus += End8_LostFocus;
                    // After this the new box has exactly one End8_KeyPress1 subscription, provided
                    // it was not already subscribed by some path other than this setter.
                    _End8.KeyPress += End8_KeyPress1;
                }
            }
        }

        internal TextBox Start8
        {
            get
            {
                return _Start8;
            }

            set
            {
                if (_Start8 != null)
                {
                    _Start8.LostFocus -= Start8_LostFocus;
                    _Start8.KeyPress -= Start8_KeyPress1;
                }

                _Start8 = value;
                if (_Start8 != null)
                {
                    // Attaching only when the value is not null keeps a null assignment from
                    // throwing when it tries to subscribe to a missing box.
                    _Start8.LostFocus += Start8_LostFocus;
                    _Start8.KeyPress += Start8_KeyPress1;
                }
            }
        }

        /// <summary>
        /// Fri8 through Hol8 cover interval 8's day and Hol boxes and follow the same pattern as
        /// Fri6.
        /// </summary>
        internal CheckBox Fri8
        {
            get
            {
                return _Fri8;
            }

            set
            {
                if (_Fri8 != null)
                {
                    _Fri8.CheckedChanged -= Fri8_CheckedChanged;
                }

                _Fri8 = value;
                if (_Fri8 != null)
                {
                    _Fri8.CheckedChanged += Fri8_CheckedChanged;
                }
            }
        }

        internal CheckBox Sun8
        {
            get
            {
                return _Sun8;
            }

            set
            {
                if (_Sun8 != null)
                {
                    _Sun8.CheckedChanged -= Sun8_CheckedChanged;
                }

                _Sun8 = value;
                if (_Sun8 != null)
                {
                    _Sun8.CheckedChanged += Sun8_CheckedChanged;
                }
            }
        }

        internal CheckBox Mon8
        {
            get
            {
                return _Mon8;
            }

            set
            {
                if (_Mon8 != null)
                {
                    _Mon8.CheckedChanged -= Mon8_CheckedChanged;
                }

                _Mon8 = value;
                if (_Mon8 != null)
                {
                    _Mon8.CheckedChanged += Mon8_CheckedChanged;
                }
            }
        }

        internal CheckBox Tue8
        {
            get
            {
                return _Tue8;
            }

            set
            {
                if (_Tue8 != null)
                {
                    _Tue8.CheckedChanged -= Tue8_CheckedChanged;
                }

                _Tue8 = value;
                if (_Tue8 != null)
                {
                    _Tue8.CheckedChanged += Tue8_CheckedChanged;
                }
            }
        }

        internal CheckBox Wed8
        {
            get
            {
                return _Wed8;
            }

            set
            {
                if (_Wed8 != null)
                {
                    _Wed8.CheckedChanged -= Wed8_CheckedChanged;
                }

                _Wed8 = value;
                if (_Wed8 != null)
                {
                    _Wed8.CheckedChanged += Wed8_CheckedChanged;
                }
            }
        }

        internal CheckBox Thu8
        {
            get
            {
                return _Thu8;
            }

            set
            {
                if (_Thu8 != null)
                {
                    _Thu8.CheckedChanged -= Thu8_CheckedChanged;
                }

                _Thu8 = value;
                if (_Thu8 != null)
                {
                    _Thu8.CheckedChanged += Thu8_CheckedChanged;
                }
            }
        }

        internal CheckBox Sat8
        {
            get
            {
                return _Sat8;
            }

            set
            {
                if (_Sat8 != null)
                {
                    _Sat8.CheckedChanged -= Sat8_CheckedChanged;
                }

                _Sat8 = value;
                if (_Sat8 != null)
                {
                    _Sat8.CheckedChanged += Sat8_CheckedChanged;
                }
            }
        }

        /// <summary>
        /// Hol8 is the last check box property; assigning it swaps the Hol8_CheckedChanged
        /// subscription from the old box to the new one.
        /// </summary>
        internal CheckBox Hol8
        {
            get
            {
                return _Hol8;
            }

            set
            {
                if (_Hol8 != null)
                {
                    _Hol8.CheckedChanged -= Hol8_CheckedChanged;
                }

                _Hol8 = value;
                if (_Hol8 != null)
                {
                    _Hol8.CheckedChanged += Hol8_CheckedChanged;
                }
            }
        }

        /// <summary>
        /// Unlike the interval text boxes, the schedule name box gets only ScheduleName_KeyPress,
        /// so losing focus triggers nothing here; its handler runs on character keys only.
        /// </summary>
        internal TextBox ScheduleName
        {
            get
            {
                return _ScheduleName;
            }

            set
            {
                if (_ScheduleName != null)
                {
                    _ScheduleName.KeyPress -= ScheduleName_KeyPress;
                }

                // Storing before attaching means ScheduleName_KeyPress sees the new box in
                // _ScheduleName by the time any key reaches it.
                _ScheduleName = value;
                if (_ScheduleName != null)
                {
                    _ScheduleName.KeyPress += ScheduleName_KeyPress;
                }
            }
        }

        /// <summary>
        /// The property is named Cancel but its handler is CancelButton_Click; Click fires on a
        /// mouse click and also when the focused button is activated from the keyboard.
        /// </summary>
        internal Button Cancel
        {
            get
            {
                return _Cancel;
            }

            set
            {
                if (_Cancel != null)
                {
                    // Removing CancelButton_Click from a replaced button keeps it from acting for
                    // this form once it is no longer held here.
                    _Cancel.Click -= CancelButton_Click;
                }

                _Cancel = value;
                if (_Cancel != null)
                {
                    // Reassigning the same button leaves one Click subscription, because it was
                    // removed above before being added again here.
                    _Cancel.Click += CancelButton_Click;
                }
            }
        }
    }
}
