using System.Drawing;
using System.Windows.Forms;

namespace CsOSIDLibrary.Tests
{
    /// <summary>Start order that the program has and the test process lacks</summary>
    /// <remarks>Under Mono the first control loads GTK+ 2 (theme) and OpenCvSharpExtern links GTK+ 3:
    /// if OpenCV is loaded first, creating a control aborts the process ("GTK+ 2.x symbols detected").
    /// The program always shows its window before any comparison, so tests that reach OpenCV call
    /// Init() first to bring up System.Drawing and WinForms in that order.</remarks>
    internal static class TestEnvironment
    {
        static TestEnvironment()
        {
            using (new Bitmap(1, 1))
            {
            }
            using (new Control())
            {
            }
        }

        internal static void Init()
        {
        }
    }
}
