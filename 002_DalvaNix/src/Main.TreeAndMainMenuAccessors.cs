/*
 * Wraps each menu item, toolbar, tree view, caption box, context menu and timer field of the main
 * form in a property whose setter moves event subscriptions from the old component to the new one.
 * Every setter runs the same three steps: it detaches this form's handlers from the component
 * currently stored, stores the new value, and then attaches the same handlers to that value when
 * it is not null. Getters and setters are marked Synchronized, so they lock on the form instance,
 * and a swap cannot interleave with a read or with another swap on the same form. Assigning these
 * properties rather than their backing fields is what keeps the handlers connected. Writing a
 * field directly skips both the detach and the attach.
 */
using System.Runtime.CompilerServices;
using System.Windows.Forms;

namespace DalvaNix
{
	public partial class Main : Form
	{
		/// <summary>
		/// Wires the Click of whichever item is stored here to MenuItem50_Click. The same detach,
		/// store, attach order repeats in every MenuItem property below, and only the handler named
		/// differs.
		/// </summary>
		internal System.Windows.Forms.MenuItem MenuItem50
		{
			// Synchronized on an instance accessor locks the Main object itself. This getter
			// therefore waits while any other Synchronized member of the same form is running,
			// including every setter in this file.
			[MethodImpl(MethodImplOptions.Synchronized)]
			get { return _MenuItem50; }
			// The setter holds the same lock as the getter, so a reader on another thread never
			// sees the new field while the handlers are still being moved.
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				// Detaching first matters here. If the old item kept its subscription, clicking it
				// after a replacement would still run MenuItem50_Click on this form.
				if (_MenuItem50 != null)
					_MenuItem50.Click -= MenuItem50_Click;
				_MenuItem50 = value;
				// Assigning null stops here with no handler attached, so setting the property to
				// null is the way to disconnect the item completely.
				if (_MenuItem50 != null)
					_MenuItem50.Click += MenuItem50_Click;
			}
		}

		/// <summary>
		/// The toolbar carries two subscriptions, ButtonClick and MouseMove. Both move together, so
		/// an old and a new toolbar never each hold one of them.
		/// </summary>
		internal System.Windows.Forms.ToolBar MainToolBar
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			get { return _MainToolBar; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				if (_MainToolBar != null)
				{
					// Removing a handler that is not in the event's invocation list does nothing.
					// This step is therefore harmless even if the old toolbar was never subscribed
					// through this setter.
					_MainToolBar.ButtonClick -= ToolBar1_ButtonClick;
					_MainToolBar.MouseMove -= ToolBar1_MouseMove;
				}
				_MainToolBar = value;
				if (_MainToolBar != null)
				{
					// When the same toolbar instance is assigned again, both handlers are removed
					// above and then added here. It ends with exactly one ButtonClick and one
					// MouseMove subscription rather than two.
					_MainToolBar.ButtonClick += ToolBar1_ButtonClick;
					_MainToolBar.MouseMove += ToolBar1_MouseMove;
				}
			}
		}

		internal System.Windows.Forms.MenuItem MenuItem64
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			get { return _MenuItem64; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				// The -= builds a new delegate from the method group. It still removes the earlier
				// subscription, because delegates compare equal when their target and method
				// match.
				if (_MenuItem64 != null)
					_MenuItem64.Click -= MenuItem64_Click;
				// The field is written between the detach and the attach. Once the setter returns,
				// the stored item and the subscribed item are the same object.
				_MenuItem64 = value;
				if (_MenuItem64 != null)
					_MenuItem64.Click += MenuItem64_Click;
			}
		}

		internal System.Windows.Forms.MenuItem MenuItem65
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			get { return _MenuItem65; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				if (_MenuItem65 != null)
					_MenuItem65.Click -= MenuItem65_Click;
				_MenuItem65 = value;
				if (_MenuItem65 != null)
					_MenuItem65.Click += MenuItem65_Click;
			}
		}

		internal System.Windows.Forms.MenuItem MenuItem66
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			get { return _MenuItem66; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				if (_MenuItem66 != null)
					_MenuItem66.Click -= MenuItem66_Click;
				_MenuItem66 = value;
				if (_MenuItem66 != null)
					_MenuItem66.Click += MenuItem66_Click;
			}
		}

		internal System.Windows.Forms.MenuItem MenuItem71
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			get { return _MenuItem71; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				if (_MenuItem71 != null)
					_MenuItem71.Click -= MenuItem71_Click;
				_MenuItem71 = value;
				if (_MenuItem71 != null)
					_MenuItem71.Click += MenuItem71_Click;
			}
		}

		internal System.Windows.Forms.MenuItem MenuItem77
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			get { return _MenuItem77; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				if (_MenuItem77 != null)
					_MenuItem77.Click -= MenuItem77_Click;
				_MenuItem77 = value;
				if (_MenuItem77 != null)
					_MenuItem77.Click += MenuItem77_Click;
			}
		}

		internal System.Windows.Forms.MenuItem MenuItem81
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			get { return _MenuItem81; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				if (_MenuItem81 != null)
					_MenuItem81.Click -= MenuItem81_Click;
				_MenuItem81 = value;
				if (_MenuItem81 != null)
					_MenuItem81.Click += MenuItem81_Click;
			}
		}

		/// <summary>
		/// MenuItem53, 56, 58 and 59 below each get their own handler of matching name. No two of
		/// them share a handler in this file.
		/// </summary>
		internal System.Windows.Forms.MenuItem MenuItem53
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			get { return _MenuItem53; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				if (_MenuItem53 != null)
					_MenuItem53.Click -= MenuItem53_Click;
				_MenuItem53 = value;
				if (_MenuItem53 != null)
					_MenuItem53.Click += MenuItem53_Click;
			}
		}

		internal System.Windows.Forms.MenuItem MenuItem56
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			get { return _MenuItem56; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				if (_MenuItem56 != null)
					_MenuItem56.Click -= MenuItem56_Click;
				_MenuItem56 = value;
				if (_MenuItem56 != null)
					_MenuItem56.Click += MenuItem56_Click;
			}
		}

		internal System.Windows.Forms.MenuItem MenuItem58
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			get { return _MenuItem58; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				if (_MenuItem58 != null)
					_MenuItem58.Click -= MenuItem58_Click;
				_MenuItem58 = value;
				if (_MenuItem58 != null)
					_MenuItem58.Click += MenuItem58_Click;
			}
		}

		internal System.Windows.Forms.MenuItem MenuItem59
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			get { return _MenuItem59; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				if (_MenuItem59 != null)
					_MenuItem59.Click -= MenuItem59_Click;
				_MenuItem59 = value;
				if (_MenuItem59 != null)
					_MenuItem59.Click += MenuItem59_Click;
			}
		}

		/// <summary>
		/// Both MouseDown and MouseMove of the tree are routed to this form. The new tree is
		/// subscribed only after the field already points to it, so a handler that reads ItemTree
		/// during those events sees the new tree.
		/// </summary>
		internal System.Windows.Forms.TreeView ItemTree
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			get { return _ItemTree; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				if (_ItemTree != null)
				{
					// Both tree events are detached before the swap, so the old tree stops
					// forwarding mouse input to this form.
					_ItemTree.MouseDown -= ItemTree_MouseDown;
					_ItemTree.MouseMove -= ItemTree_MouseMove;
				}
				_ItemTree = value;
				if (_ItemTree != null)
				{
					_ItemTree.MouseDown += ItemTree_MouseDown;
					_ItemTree.MouseMove += ItemTree_MouseMove;
				}
			}
		}

		internal System.Windows.Forms.MenuItem MenuItem86
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			get { return _MenuItem86; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				if (_MenuItem86 != null)
					_MenuItem86.Click -= MenuItem86_Click;
				_MenuItem86 = value;
				if (_MenuItem86 != null)
					_MenuItem86.Click += MenuItem86_Click;
			}
		}

		internal System.Windows.Forms.MenuItem MenuItem88
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			get { return _MenuItem88; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				if (_MenuItem88 != null)
					_MenuItem88.Click -= MenuItem88_Click;
				_MenuItem88 = value;
				if (_MenuItem88 != null)
					_MenuItem88.Click += MenuItem88_Click;
			}
		}

		/// <summary>
		/// Only MouseMove is hooked on the caption text box. No other event of that box is
		/// connected by this property.
		/// </summary>
		internal System.Windows.Forms.TextBox StatusCaption
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			get { return _StatusCaption; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				if (_StatusCaption != null)
					_StatusCaption.MouseMove -= StatusCaption_MouseMove;
				_StatusCaption = value;
				if (_StatusCaption != null)
					_StatusCaption.MouseMove += StatusCaption_MouseMove;
			}
		}

		internal System.Windows.Forms.MenuItem MenuItem92
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			get { return _MenuItem92; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				if (_MenuItem92 != null)
					_MenuItem92.Click -= MenuItem92_Click;
				_MenuItem92 = value;
				if (_MenuItem92 != null)
					_MenuItem92.Click += MenuItem92_Click;
			}
		}

		internal System.Windows.Forms.MenuItem MenuItem99
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			get { return _MenuItem99; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				if (_MenuItem99 != null)
					_MenuItem99.Click -= MenuItem99_Click;
				_MenuItem99 = value;
				if (_MenuItem99 != null)
					_MenuItem99.Click += MenuItem99_Click;
			}
		}

		internal System.Windows.Forms.MenuItem MenuItem102
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			get { return _MenuItem102; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				if (_MenuItem102 != null)
					_MenuItem102.Click -= MenuItem102_Click;
				_MenuItem102 = value;
				if (_MenuItem102 != null)
					_MenuItem102.Click += MenuItem102_Click;
			}
		}

		internal System.Windows.Forms.MenuItem MenuItem105
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			get { return _MenuItem105; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				if (_MenuItem105 != null)
					_MenuItem105.Click -= MenuItem105_Click;
				_MenuItem105 = value;
				if (_MenuItem105 != null)
					_MenuItem105.Click += MenuItem105_Click;
			}
		}

		internal System.Windows.Forms.MenuItem MenuItem108
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			get { return _MenuItem108; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				if (_MenuItem108 != null)
					_MenuItem108.Click -= MenuItem108_Click;
				_MenuItem108 = value;
				if (_MenuItem108 != null)
					_MenuItem108.Click += MenuItem108_Click;
			}
		}

		internal System.Windows.Forms.MenuItem MenuItem111
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			get { return _MenuItem111; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				if (_MenuItem111 != null)
					_MenuItem111.Click -= MenuItem111_Click;
				_MenuItem111 = value;
				if (_MenuItem111 != null)
					_MenuItem111.Click += MenuItem111_Click;
			}
		}

		internal System.Windows.Forms.MenuItem MenuItem114
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			get { return _MenuItem114; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				if (_MenuItem114 != null)
					_MenuItem114.Click -= MenuItem114_Click;
				_MenuItem114 = value;
				if (_MenuItem114 != null)
					_MenuItem114.Click += MenuItem114_Click;
			}
		}

		internal System.Windows.Forms.MenuItem MenuItem116
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			get { return _MenuItem116; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				if (_MenuItem116 != null)
					_MenuItem116.Click -= MenuItem116_Click;
				_MenuItem116 = value;
				if (_MenuItem116 != null)
					_MenuItem116.Click += MenuItem116_Click;
			}
		}

		internal System.Windows.Forms.MenuItem MenuItem117
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			get { return _MenuItem117; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				if (_MenuItem117 != null)
					_MenuItem117.Click -= MenuItem117_Click;
				_MenuItem117 = value;
				if (_MenuItem117 != null)
					_MenuItem117.Click += MenuItem117_Click;
			}
		}

		/// <summary>
		/// A context menu raises Popup before it is displayed, so DeviceMenuSynchronous_Popup runs
		/// each time this menu opens. Swapping the menu moves that hook to the new one.
		/// </summary>
		internal System.Windows.Forms.ContextMenu DeviceMenuSynchronous
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			get { return _DeviceMenuSynchronous; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				if (_DeviceMenuSynchronous != null)
					_DeviceMenuSynchronous.Popup -= DeviceMenuSynchronous_Popup;
				_DeviceMenuSynchronous = value;
				if (_DeviceMenuSynchronous != null)
					_DeviceMenuSynchronous.Popup += DeviceMenuSynchronous_Popup;
			}
		}

		/// <summary>
		/// Items 122, 123 and 124 each get a different handler from this file, so the wiring for
		/// one can be changed without touching the others.
		/// </summary>
		internal System.Windows.Forms.MenuItem MenuItem122
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			get { return _MenuItem122; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				if (_MenuItem122 != null)
					_MenuItem122.Click -= MenuItem122_Click;
				_MenuItem122 = value;
				if (_MenuItem122 != null)
					_MenuItem122.Click += MenuItem122_Click;
			}
		}

		internal System.Windows.Forms.MenuItem MenuItem123
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			get { return _MenuItem123; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				if (_MenuItem123 != null)
					_MenuItem123.Click -= MenuItem123_Click;
				_MenuItem123 = value;
				if (_MenuItem123 != null)
					_MenuItem123.Click += MenuItem123_Click;
			}
		}

		internal System.Windows.Forms.MenuItem MenuItem124
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			get { return _MenuItem124; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				if (_MenuItem124 != null)
					_MenuItem124.Click -= MenuItem124_Click;
				_MenuItem124 = value;
				if (_MenuItem124 != null)
					_MenuItem124.Click += MenuItem124_Click;
			}
		}

		/// <summary>
		/// The setter moves only the Tick subscription. It does not start, stop or change the
		/// interval of either timer, so a replaced timer that is still enabled keeps ticking
		/// without calling ClientInactivityTimer_Tick.
		/// </summary>
		internal System.Windows.Forms.Timer ClientInactivityTimer
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			get { return _ClientInactivityTimer; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				if (_ClientInactivityTimer != null)
					_ClientInactivityTimer.Tick -= ClientInactivityTimer_Tick;
				_ClientInactivityTimer = value;
				// A Windows Forms timer raises Tick on the thread that owns the form's message
				// loop. The handler attached here therefore runs on the UI thread.
				if (_ClientInactivityTimer != null)
					_ClientInactivityTimer.Tick += ClientInactivityTimer_Tick;
			}
		}

		/// <summary>
		/// The named items Database, System, Reports and Help follow the same pattern, each wired
		/// to a handler whose name matches the property.
		/// </summary>
		internal System.Windows.Forms.MenuItem MenuItemDatabase
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			get { return _MenuItemDatabase; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				if (_MenuItemDatabase != null)
					_MenuItemDatabase.Click -= MenuItemDatabase_Click;
				_MenuItemDatabase = value;
				if (_MenuItemDatabase != null)
					_MenuItemDatabase.Click += MenuItemDatabase_Click;
			}
		}

		internal System.Windows.Forms.MenuItem MenuItemSystem
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			get { return _MenuItemSystem; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				if (_MenuItemSystem != null)
					_MenuItemSystem.Click -= MenuItemSystem_Click;
				_MenuItemSystem = value;
				if (_MenuItemSystem != null)
					_MenuItemSystem.Click += MenuItemSystem_Click;
			}
		}

		internal System.Windows.Forms.MenuItem MenuItemReports
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			get { return _MenuItemReports; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				if (_MenuItemReports != null)
					_MenuItemReports.Click -= MenuItemReports_Click;
				_MenuItemReports = value;
				if (_MenuItemReports != null)
					_MenuItemReports.Click += MenuItemReports_Click;
			}
		}

		internal System.Windows.Forms.MenuItem MenuItemHelp
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			get { return _MenuItemHelp; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				if (_MenuItemHelp != null)
					_MenuItemHelp.Click -= MenuItemHelp_Click;
				_MenuItemHelp = value;
				if (_MenuItemHelp != null)
					_MenuItemHelp.Click += MenuItemHelp_Click;
			}
		}

		/// <summary>
		/// This item is wired to MenuItem14_Click. The MenuItem14 property further down uses
		/// MenuItem14_Click_1, which is a separate method, so editing one handler does not change
		/// what the other item does.
		/// </summary>
		internal System.Windows.Forms.MenuItem MenuItemOptions
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			get { return _MenuItemOptions; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				if (_MenuItemOptions != null)
					_MenuItemOptions.Click -= MenuItem14_Click;
				_MenuItemOptions = value;
				if (_MenuItemOptions != null)
					_MenuItemOptions.Click += MenuItem14_Click;
			}
		}

		/// <summary>
		/// Exit is wired to MenuItem3_Click. The handler name does not follow the property name, so
		/// find the handler through this line rather than by the item's name.
		/// </summary>
		internal System.Windows.Forms.MenuItem MenuItemExit
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			get { return _MenuItemExit; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				if (_MenuItemExit != null)
					_MenuItemExit.Click -= MenuItem3_Click;
				_MenuItemExit = value;
				if (_MenuItemExit != null)
					_MenuItemExit.Click += MenuItem3_Click;
			}
		}

		/// <summary>
		/// Log is wired to MenuItem13_Click. As with Exit and Options, the handler name has no link
		/// to the property name.
		/// </summary>
		internal System.Windows.Forms.MenuItem MenuItemLog
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			get { return _MenuItemLog; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				if (_MenuItemLog != null)
					_MenuItemLog.Click -= MenuItem13_Click;
				_MenuItemLog = value;
				if (_MenuItemLog != null)
					_MenuItemLog.Click += MenuItem13_Click;
			}
		}

		internal System.Windows.Forms.MenuItem MenuItem8
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			get { return _MenuItem8; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				if (_MenuItem8 != null)
					_MenuItem8.Click -= MenuItem8_Click;
				_MenuItem8 = value;
				if (_MenuItem8 != null)
					_MenuItem8.Click += MenuItem8_Click;
			}
		}

		/// <summary>
		/// This property detaches and attaches MenuItem14_Click_1, not MenuItem14_Click. Both the
		/// -= and the += must name the same method, or the old subscription would stay behind.
		/// </summary>
		internal System.Windows.Forms.MenuItem MenuItem14
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			get { return _MenuItem14; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				if (_MenuItem14 != null)
					_MenuItem14.Click -= MenuItem14_Click_1;
				_MenuItem14 = value;
				if (_MenuItem14 != null)
					_MenuItem14.Click += MenuItem14_Click_1;
			}
		}

		internal System.Windows.Forms.MenuItem MenuItem19
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			get { return _MenuItem19; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				if (_MenuItem19 != null)
					_MenuItem19.Click -= MenuItem19_Click;
				_MenuItem19 = value;
				if (_MenuItem19 != null)
					_MenuItem19.Click += MenuItem19_Click;
			}
		}

		internal System.Windows.Forms.MenuItem MenuItem95
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			get { return _MenuItem95; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				if (_MenuItem95 != null)
					_MenuItem95.Click -= MenuItem95_Click;
				_MenuItem95 = value;
				if (_MenuItem95 != null)
					_MenuItem95.Click += MenuItem95_Click;
			}
		}

		internal System.Windows.Forms.MenuItem MenuItem96
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			get { return _MenuItem96; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				if (_MenuItem96 != null)
					_MenuItem96.Click -= MenuItem96_Click;
				_MenuItem96 = value;
				if (_MenuItem96 != null)
					_MenuItem96.Click += MenuItem96_Click;
			}
		}

		/// <summary>
		/// This property is declared protected internal. It can also be read and replaced from a
		/// subclass of Main in another assembly, and such a replacement still goes through this
		/// setter and keeps MenuItem70_Click attached.
		/// </summary>
		protected internal System.Windows.Forms.MenuItem MenuItem70
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			get { return _MenuItem70; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				if (_MenuItem70 != null)
					_MenuItem70.Click -= MenuItem70_Click;
				_MenuItem70 = value;
				if (_MenuItem70 != null)
					_MenuItem70.Click += MenuItem70_Click;
			}
		}

		/// <summary>
		/// Item 126 drives DeleteAccessLevel_click, and item 127 below drives
		/// EditAccessLevel_Click. Note the lowercase c in the delete handler's name when searching
		/// for it.
		/// </summary>
		internal System.Windows.Forms.MenuItem MenuItem126
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			get { return _MenuItem126; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				if (_MenuItem126 != null)
					_MenuItem126.Click -= DeleteAccessLevel_click;
				_MenuItem126 = value;
				if (_MenuItem126 != null)
					_MenuItem126.Click += DeleteAccessLevel_click;
			}
		}

		internal System.Windows.Forms.MenuItem MenuItem127
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			get { return _MenuItem127; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				// The same detach-first order applies, so reassigning item 127, even to itself,
				// never leaves two Edit subscriptions on one item.
				if (_MenuItem127 != null)
					_MenuItem127.Click -= EditAccessLevel_Click;
				_MenuItem127 = value;
				if (_MenuItem127 != null)
					_MenuItem127.Click += EditAccessLevel_Click;
			}
		}
	}
}
