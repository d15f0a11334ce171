/*
 * Collects the full path of each .scr file found directly in the system folder, once, when the
 * object is constructed, and lets COM callers read them by count and index. Files added or removed
 * later are not reflected.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Runtime.InteropServices;

namespace ScreenSaverGadget
{
	#region ScreenSaverPathCollection
	[ComVisible(true)]
	[Guid("1E6B2442-C97E-4583-A735-DE2B5ECC0D29")]
    public class ScreenSaverPathCollection
    {
        public ScreenSaverPathCollection()
        {
            BuildList();
        }

        public int Count
        {   
            get
            {
                return paths.Count;
            }
        }

        /// <summary>
        /// Index must lie in 0..Count-1; anything else makes the list throw.
        /// </summary>
        public string GetAt(int index)
        {
            return paths[index];
        }


        void BuildList()
        {
            // The search is not recursive, so subfolders are skipped.
            string[] files = Directory.GetFiles(Environment.GetFolderPath(Environment.SpecialFolder.System), "*.scr");
            foreach (string file in files)
            {
                paths.Add(file);
            }
        }

        List<string> paths = new List<string>();

    }
	#endregion
}
