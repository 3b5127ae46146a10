using System;
using Microsoft.VisualBasic.ApplicationServices;

namespace DalvaNix.My
{
    /// <summary>
    /// The application framework start: shows the default instance of Main and ends when it closes.
    /// </summary>
    internal class MyApplication : WindowsFormsApplicationBase
    {
        public MyApplication()
        {
            IsSingleInstance = false;
            EnableVisualStyles = true;
            ShutdownStyle = ShutdownMode.AfterMainFormCloses;
        }

        protected override void OnCreateMainForm()
        {
            MainForm = MyProject.Forms.Main;
        }

        [STAThread]
        internal static void Main(string[] args)
        {
            MyProject.Application.Run(args);
        }
    }
}
