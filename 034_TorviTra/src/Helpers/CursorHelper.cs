/*
 * Turns cursor bytes into a WinForms Cursor by writing them to a temporary file, loading that file
 * through the Win32 LoadCursorFromFile call, and then deleting the file.
 */
namespace TorviTra.Helpers
{
    #region Namespaces
    using System;
    using System.IO;
    using System.Runtime.InteropServices;
    using System.Windows.Forms;
    #endregion

    public static class CursorHelper
    {
        [DllImport("user32.dll")]
        private static extern IntPtr LoadCursorFromFile(String fileName);

        /// <summary>
        /// Loads the cursor from the Stream.
        /// </summary>
        /// <param name="cursorResource">The cursor stream.</param>
        /// <returns>A cursor</returns>
        public static Cursor Load(Byte[] cursorResource)
        {
            String fileName = Path.GetTempFileName();
            File.WriteAllBytes(fileName, cursorResource);

            var cursor = new Cursor(LoadCursorFromFile(fileName));

            // The file is deleted only after the handle is loaded, because the native call reads
            // the cursor from the file path.
            File.Delete(fileName);

            return cursor;
        }
    }
}
