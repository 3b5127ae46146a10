using Microsoft.VisualBasic;
using System.Windows.Forms;
using System.Management;
using System.Timers;
using System.Net.Sockets;
namespace DalvaNix
{
    public partial class Main : System.Windows.Forms.Form
	{
		/// <summary>
		/// Write this only through the property below. Setting the field directly skips the handler
		/// swap and leaves the Popup event wired to the wrong menu, or to none.
		/// </summary>
		private System.Windows.Forms.ContextMenu _StatusPopupSyncronous;

		internal System.Windows.Forms.ContextMenu StatusPopupSyncronous
		{
			// Synchronized on an instance accessor locks the whole form instance. This getter and
			// setter therefore share one lock with every other accessor in this class that carries
			// the same attribute, and none of them run at the same time.
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			get
			{
				return _StatusPopupSyncronous;
			}
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				// Detach from the outgoing menu first. Otherwise it keeps raising the handler
				// after being replaced, and its subscription keeps this form reachable from it.
				if (_StatusPopupSyncronous != null)
				{
					_StatusPopupSyncronous.Popup -= StatusPopupSyncronous_Popup;
				}
				// Null is accepted: the old menu is detached and nothing new is attached.
				// Assigning the same instance again detaches and then reattaches, so the handler
				// still runs once per Popup rather than twice.
				_StatusPopupSyncronous = value;
				if (_StatusPopupSyncronous != null)
				{
					// Popup is raised just before the menu is shown, so item changes made by the
					// handler are visible when it opens.
					_StatusPopupSyncronous.Popup += StatusPopupSyncronous_Popup;
				}
			}
		}
		private System.Windows.Forms.MenuItem _MenuItem135;

		/// <summary>
		/// Every MenuItem property here follows the same rule: the setter moves the Click handler
		/// from the old item to the new one. The handler therefore stays bound to whichever item
		/// the property currently holds.
		/// </summary>
		internal System.Windows.Forms.MenuItem MenuItem135
		{
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			get
			{
				return _MenuItem135;
			}
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				if (_MenuItem135 != null)
				{
					_MenuItem135.Click -= MenuItem135_Click;
				}
				_MenuItem135 = value;
				if (_MenuItem135 != null)
				{
					_MenuItem135.Click += MenuItem135_Click;
				}
			}
		}
		private System.Windows.Forms.MenuItem _MenuItem137;

		internal System.Windows.Forms.MenuItem MenuItem137
		{
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			get
			{
				return _MenuItem137;
			}
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				if (_MenuItem137 != null)
				{
					_MenuItem137.Click -= MenuItem137_Click;
				}
				_MenuItem137 = value;
				if (_MenuItem137 != null)
				{
					_MenuItem137.Click += MenuItem137_Click;
				}
			}
		}
		private System.Windows.Forms.MenuItem _MenuItem138;

		internal System.Windows.Forms.MenuItem MenuItem138
		{
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			get
			{
				return _MenuItem138;
			}
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				if (_MenuItem138 != null)
				{
					_MenuItem138.Click -= MenuItem138_Click;
				}
				_MenuItem138 = value;
				if (_MenuItem138 != null)
				{
					_MenuItem138.Click += MenuItem138_Click;
				}
			}
		}
		private System.Windows.Forms.MenuItem _MenuItem144;

		internal System.Windows.Forms.MenuItem MenuItem144
		{
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			get
			{
				return _MenuItem144;
			}
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				if (_MenuItem144 != null)
				{
					// The handler name starts in lower case here. The -= and += lines must name
					// the same method, or the old item keeps a stale subscription after
					// replacement.
					_MenuItem144.Click -= menuItem144_Click;
				}
				_MenuItem144 = value;
				if (_MenuItem144 != null)
				{
					_MenuItem144.Click += menuItem144_Click;
				}
			}
		}
		private System.Windows.Forms.MenuItem _MenuItem145;

		internal System.Windows.Forms.MenuItem MenuItem145
		{
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			get
			{
				return _MenuItem145;
			}
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				if (_MenuItem145 != null)
				{
					_MenuItem145.Click -= menuItem145_Click;
				}
				_MenuItem145 = value;
				if (_MenuItem145 != null)
				{
					_MenuItem145.Click += menuItem145_Click;
				}
			}
		}
		private System.Windows.Forms.MenuItem _MenuItem147;

		internal System.Windows.Forms.MenuItem MenuItem147
		{
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			get
			{
				return _MenuItem147;
			}
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				if (_MenuItem147 != null)
				{
					_MenuItem147.Click -= MenuItem147_Click;
				}
				_MenuItem147 = value;
				if (_MenuItem147 != null)
				{
					_MenuItem147.Click += MenuItem147_Click;
				}
			}
		}
		private System.Windows.Forms.MenuItem _MenuItem150;

		internal System.Windows.Forms.MenuItem MenuItem150
		{
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			get
			{
				return _MenuItem150;
			}
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				if (_MenuItem150 != null)
				{
					// This item runs FirstPersonInEnabled_Click and MenuItem151 runs
					// FirstPersonInDisabled_Click. Swapping the two item instances swaps which
					// action each menu entry performs.
					_MenuItem150.Click -= FirstPersonInEnabled_Click;
				}
				_MenuItem150 = value;
				if (_MenuItem150 != null)
				{
					_MenuItem150.Click += FirstPersonInEnabled_Click;
				}
			}
		}
		private System.Windows.Forms.MenuItem _MenuItem151;

		internal System.Windows.Forms.MenuItem MenuItem151
		{
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			get
			{
				return _MenuItem151;
			}
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				if (_MenuItem151 != null)
				{
					_MenuItem151.Click -= FirstPersonInDisabled_Click;
				}
				_MenuItem151 = value;
				if (_MenuItem151 != null)
				{
					_MenuItem151.Click += FirstPersonInDisabled_Click;
				}
			}
		}
		private System.Windows.Forms.MenuItem _MenuItem153;

		internal System.Windows.Forms.MenuItem MenuItem153
		{
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			get
			{
				return _MenuItem153;
			}
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				if (_MenuItem153 != null)
				{
					_MenuItem153.Click -= MenuItem153_Click;
				}
				_MenuItem153 = value;
				if (_MenuItem153 != null)
				{
					_MenuItem153.Click += MenuItem153_Click;
				}
			}
		}
		private System.Windows.Forms.MenuItem _MenuItem155;

		internal System.Windows.Forms.MenuItem MenuItem155
		{
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			get
			{
				return _MenuItem155;
			}
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				if (_MenuItem155 != null)
				{
					// The holiday settings action is reached only through this item's Click
					// subscription to EventHolidays_Click.
					_MenuItem155.Click -= EventHolidays_Click;
				}
				_MenuItem155 = value;
				if (_MenuItem155 != null)
				{
					_MenuItem155.Click += EventHolidays_Click;
				}
			}
		}
		private System.Windows.Forms.MenuItem _MenuItem156;

		internal System.Windows.Forms.MenuItem MenuItem156
		{
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			get
			{
				return _MenuItem156;
			}
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				if (_MenuItem156 != null)
				{
					_MenuItem156.Click -= MenuItem156_Click;
				}
				_MenuItem156 = value;
				if (_MenuItem156 != null)
				{
					_MenuItem156.Click += MenuItem156_Click;
				}
			}
		}
		private System.Windows.Forms.MenuItem _MenuItem164;

		internal System.Windows.Forms.MenuItem MenuItem164
		{
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			get
			{
				return _MenuItem164;
			}
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				if (_MenuItem164 != null)
				{
					_MenuItem164.Click -= MenuItem164_Click;
				}
				_MenuItem164 = value;
				if (_MenuItem164 != null)
				{
					_MenuItem164.Click += MenuItem164_Click;
				}
			}
		}
		private System.Windows.Forms.MenuItem _MenuItem160;

		internal System.Windows.Forms.MenuItem MenuItem160
		{
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			get
			{
				return _MenuItem160;
			}
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				if (_MenuItem160 != null)
				{
					_MenuItem160.Click -= MenuItem160_Click;
				}
				_MenuItem160 = value;
				if (_MenuItem160 != null)
				{
					_MenuItem160.Click += MenuItem160_Click;
				}
			}
		}
		private System.Windows.Forms.MenuItem _MenuItem161;

		internal System.Windows.Forms.MenuItem MenuItem161
		{
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			get
			{
				return _MenuItem161;
			}
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				if (_MenuItem161 != null)
				{
					_MenuItem161.Click -= MenuItem161_Click;
				}
				_MenuItem161 = value;
				if (_MenuItem161 != null)
				{
					_MenuItem161.Click += MenuItem161_Click;
				}
			}
		}
		private System.Windows.Forms.MenuItem _MenuItem172;

		internal System.Windows.Forms.MenuItem MenuItem172
		{
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			get
			{
				return _MenuItem172;
			}
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				if (_MenuItem172 != null)
				{
					// Device deletion is reached through this item. Replacing the item without
					// going through this setter leaves the delete command unwired.
					_MenuItem172.Click -= DeleteDeviceSyncronous_Click;
				}
				_MenuItem172 = value;
				if (_MenuItem172 != null)
				{
					_MenuItem172.Click += DeleteDeviceSyncronous_Click;
				}
			}
		}
		private System.Windows.Forms.MenuItem _MenuItem1;

		internal System.Windows.Forms.MenuItem MenuItem1
		{
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			get
			{
				return _MenuItem1;
			}
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				if (_MenuItem1 != null)
				{
					_MenuItem1.Click -= MenuItem1_Click;
				}
				_MenuItem1 = value;
				if (_MenuItem1 != null)
				{
					_MenuItem1.Click += MenuItem1_Click;
				}
			}
		}
	}
}
