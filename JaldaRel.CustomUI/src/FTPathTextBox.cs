/*
 * Text box that stores a raw path in Path but displays it with a known special folder replaced by
 * that folder's display name.
 */
using System;
using System.Windows.Forms;
using System.ComponentModel;

using JaldaRel.FileSyncCommon;

namespace JaldaRel.CustomUI
{
    public class FTPathTextBox : TextBox
    {
        [EditorBrowsableAttribute(EditorBrowsableState.Always)]
        [BrowsableAttribute(true)]
        [BindableAttribute(true)]
        string path;
        public string Path
        {
            get { return path; }
            set
            {
                path = value;
                if (value != null)
                {
                    bool replace = false;
                    // Tries the special folders from Applications up to, but not including,
                    // Personal, and the first one whose path is a prefix of the value wins.
                    for (FTFileSyncFolders.FTSpecialFolders specFolder = FTFileSyncFolders.FTSpecialFolders.Applications;
                         specFolder < FTFileSyncFolders.FTSpecialFolders.Personal; ++specFolder)
                    {
                        string apath = FTFileSyncFolders.GetFolderPath(specFolder);
                        // A folder this system lacks ("") is no prefix of any path
                        if (apath.Length > 0 && path.StartsWith(apath))
                        {
                            // Replace swaps every occurrence of the folder path, so a value
                            // "<folder>\a" is shown as "<name>\a".
                            Text = path.Replace(apath, FTFileSyncFolders.FTSpecialFoldersNames[(int)specFolder]);
                            replace = true;
                            break;
                        }
                    }
                    if (!replace)
                    {
                        Text = path;
                    }
                }
                else
                {
                    // A null Path clears the displayed text.
                    Text = string.Empty;
                }
            }
        }
    }
}
