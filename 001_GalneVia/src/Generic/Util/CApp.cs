/*
 * Gives the application's base directory and the primary screen width, and shows a simple message
 * box.
 */
using System;
using System.Drawing;		// Bitmap
using System.Drawing.Imaging;		// Bitmap
using System.Windows.Forms;

namespace Generic.Util
{
    class CApp
    {
        internal static string Path
        {
            get {
                // BaseDirectory is where the app domain loads assemblies from, which can differ
                // from the current working directory.
                return AppDomain.CurrentDomain.BaseDirectory;
            }
        }
        internal static int ScreenWidth
        {
            get
            {
                return Screen.PrimaryScreen.Bounds.Width;
            }
        }

        static internal void MsgBox(string text, string caption)
        {
            MessageBox.Show(text ,caption);
        }

    }
}
