using System;
using System.Linq;
using System.Text;
using System.Runtime.InteropServices;

namespace JaldaRel.Utils
{
    public static class FTComObjects
    {
        public static void ReleaseComObject(object reference)
        {
                try
                {
                    if (reference == null)
                    {
                        return;
                    }

                    if (Marshal.IsComObject(reference))
                    {
                        int referencesCount;
                        do
                        {
                            referencesCount = Marshal.ReleaseComObject(reference);
                        } while (referencesCount > 0);

                        reference = null;
                    }
                }
                catch
                { }
                finally
                {
                    reference = null;
                }
        }
    }

    public enum AdditionalSpecialFolders
    {
        MyVideo = 0x0071,
    }

    public class FTEnviroment
    {
        //declare the SHGetFolderPath function from the DLL
        [DllImport("shfolder.dll", CharSet = CharSet.Unicode)]
        public static extern int SHGetFolderPath(IntPtr owner,               // Window handle if a dialog is to be shown, zero otherwise
                                                 int folder,                 // CSIDL value of the folder to look up
                                                 IntPtr token,               // Access token, zero for the current user
                                                 int flags,                  // Allows specification of directory creation and alias syntax
                                                 StringBuilder path);        // Receives the output path on success

        //define the filepath enumeration. these correspond to the directory names on the drive.
        //for example, CSIDL_FAVORITES is located, by default, at C:\users\%USERPROFILE%\Favorites
        [System.Flags]
        public enum CSIDL : int
        {
            CSIDL_MYVIDEO = 0x000e,
            CSIDL_MYDOCUMENTS = 0x000c,

            CSIDL_FAVORITES = 0x0006,              // (My Favorites), user name favorites directory
        }

        //Get the path of the user's video folder
        public static string GetFolderPath(AdditionalSpecialFolders folder)
        {
            StringBuilder strBuilder = new StringBuilder(260);
            string strReturn = "";

            if (SHGetFolderPath(IntPtr.Zero, (int)CSIDL.CSIDL_MYVIDEO, IntPtr.Zero, 0, strBuilder) == 0)
            {
                strReturn = strBuilder.ToString();
            }

            return strReturn;
        }
    }

}
