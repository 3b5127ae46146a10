/*
 * Runs the Main form, with visual styles, until it closes.
 */
using System;
using System.Windows.Forms;

namespace Server_Manager
{
	static class Program
	{
		[STAThread]
		static void Main()
		{
			Application.EnableVisualStyles();
			Application.Run(new Main());
		}
	}
}
