namespace DalvaNix
{
    public partial class EditSchedule : global::System.Windows.Forms.Form
    {
        internal global::System.Windows.Forms.TextBox Start6
        {
            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get
            {
                return _Start6;
            }

            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_Start6 != null)
                {
                    _Start6.LostFocus -= Start6_LostFocus;
                    _Start6.KeyPress -= Start6_KeyPress1;
                }

                _Start6 = value;
                if (_Start6 != null)
                {
                    _Start6.LostFocus += Start6_LostFocus;
                    _Start6.KeyPress += Start6_KeyPress1;
                }
            }
        }

        internal global::System.Windows.Forms.CheckBox Fri6
        {
            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get
            {
                return _Fri6;
            }

            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_Fri6 != null)
                {
                    _Fri6.CheckedChanged -= Fri6_CheckedChanged;
                }

                _Fri6 = value;
                if (_Fri6 != null)
                {
                    _Fri6.CheckedChanged += Fri6_CheckedChanged;
                }
            }
        }

        internal global::System.Windows.Forms.CheckBox Sun6
        {
            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get
            {
                return _Sun6;
            }

            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_Sun6 != null)
                {
                    _Sun6.CheckedChanged -= Sun6_CheckedChanged;
                }

                _Sun6 = value;
                if (_Sun6 != null)
                {
                    _Sun6.CheckedChanged += Sun6_CheckedChanged;
                }
            }
        }

        internal global::System.Windows.Forms.CheckBox Mon6
        {
            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get
            {
                return _Mon6;
            }

            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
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

        internal global::System.Windows.Forms.CheckBox Tue6
        {
            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get
            {
                return _Tue6;
            }

            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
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

        internal global::System.Windows.Forms.CheckBox Wed6
        {
            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get
            {
                return _Wed6;
            }

            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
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

        internal global::System.Windows.Forms.CheckBox Thu6
        {
            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get
            {
                return _Thu6;
            }

            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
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

        internal global::System.Windows.Forms.CheckBox Sat6
        {
            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get
            {
                return _Sat6;
            }

            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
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

        internal global::System.Windows.Forms.CheckBox Hol6
        {
            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get
            {
                return _Hol6;
            }

            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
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

        internal global::System.Windows.Forms.TextBox End7
        {
            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get
            {
                return _End7;
            }

            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_End7 != null)
                {
                    _End7.LostFocus -= End7_LostFocus;
                    _End7.KeyPress -= End7_KeyPress1;
                }

                _End7 = value;
                if (_End7 != null)
                {
                    _End7.LostFocus += End7_LostFocus;
                    _End7.KeyPress += End7_KeyPress1;
                }
            }
        }

        internal global::System.Windows.Forms.TextBox Start7
        {
            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get
            {
                return _Start7;
            }

            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_Start7 != null)
                {
                    _Start7.LostFocus -= Start7_LostFocus;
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

        internal global::System.Windows.Forms.CheckBox Fri7
        {
            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get
            {
                return _Fri7;
            }

            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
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

        internal global::System.Windows.Forms.CheckBox Sun7
        {
            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get
            {
                return _Sun7;
            }

            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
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

        internal global::System.Windows.Forms.CheckBox Mon7
        {
            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get
            {
                return _Mon7;
            }

            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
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

        internal global::System.Windows.Forms.CheckBox Tue7
        {
            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get
            {
                return _Tue7;
            }

            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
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

        internal global::System.Windows.Forms.CheckBox Wed7
        {
            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get
            {
                return _Wed7;
            }

            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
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

        internal global::System.Windows.Forms.CheckBox Thu7
        {
            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get
            {
                return _Thu7;
            }

            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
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

        internal global::System.Windows.Forms.CheckBox Sat7
        {
            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get
            {
                return _Sat7;
            }

            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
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

        internal global::System.Windows.Forms.CheckBox Hol7
        {
            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get
            {
                return _Hol7;
            }

            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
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

        internal global::System.Windows.Forms.TextBox End8
        {
            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get
            {
                return _End8;
            }

            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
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
                    _End8.KeyPress += End8_KeyPress1;
                }
            }
        }

        internal global::System.Windows.Forms.TextBox Start8
        {
            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get
            {
                return _Start8;
            }

            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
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
                    _Start8.LostFocus += Start8_LostFocus;
                    _Start8.KeyPress += Start8_KeyPress1;
                }
            }
        }

        internal global::System.Windows.Forms.CheckBox Fri8
        {
            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get
            {
                return _Fri8;
            }

            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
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

        internal global::System.Windows.Forms.CheckBox Sun8
        {
            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get
            {
                return _Sun8;
            }

            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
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

        internal global::System.Windows.Forms.CheckBox Mon8
        {
            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get
            {
                return _Mon8;
            }

            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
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

        internal global::System.Windows.Forms.CheckBox Tue8
        {
            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get
            {
                return _Tue8;
            }

            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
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

        internal global::System.Windows.Forms.CheckBox Wed8
        {
            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get
            {
                return _Wed8;
            }

            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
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

        internal global::System.Windows.Forms.CheckBox Thu8
        {
            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get
            {
                return _Thu8;
            }

            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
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

        internal global::System.Windows.Forms.CheckBox Sat8
        {
            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get
            {
                return _Sat8;
            }

            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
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

        internal global::System.Windows.Forms.CheckBox Hol8
        {
            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get
            {
                return _Hol8;
            }

            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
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

        internal global::System.Windows.Forms.TextBox ScheduleName
        {
            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get
            {
                return _ScheduleName;
            }

            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_ScheduleName != null)
                {
                    _ScheduleName.KeyPress -= ScheduleName_KeyPress;
                }

                _ScheduleName = value;
                if (_ScheduleName != null)
                {
                    _ScheduleName.KeyPress += ScheduleName_KeyPress;
                }
            }
        }

        internal global::System.Windows.Forms.Button Cancel
        {
            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get
            {
                return _Cancel;
            }

            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_Cancel != null)
                {
                    _Cancel.Click -= CancelButton_Click;
                }

                _Cancel = value;
                if (_Cancel != null)
                {
                    _Cancel.Click += CancelButton_Click;
                }
            }
        }
    }
}
