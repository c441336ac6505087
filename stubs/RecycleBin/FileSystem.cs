// Stand-in for the Recycle Bin that Visual Basic's run-time reaches through FileSystem.DeleteFile and
// FileSystem.DeleteDirectory with RecycleOption.SendToRecycleBin: Mono's run-time deletes outright for it.
// Here what is sent to the Recycle Bin goes to the desktop's trash as the freedesktop.org Trash specification
// sets it out for the home trash ($XDG_DATA_HOME/Trash, by default ~/.local/share/Trash): it is moved into
// Trash/files under a free name, and Trash/info/<that name>.trashinfo records where it was and when. Every
// other option is handed on to the run-time's own FileSystem.
using System;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Text;
using Microsoft.VisualBasic.FileIO;

namespace RecycleBin
{
    public static class FileSystem
    {
        public static void DeleteFile(string file, UIOption showUI, RecycleOption recycle)
        {
            if (recycle == RecycleOption.SendToRecycleBin)
                MoveToTrash(file, false);
            else
                Microsoft.VisualBasic.FileIO.FileSystem.DeleteFile(file, showUI, recycle);
        }

        public static void DeleteDirectory(string directory, UIOption showUI, RecycleOption recycle, UICancelOption onUserCancel)
        {
            if (recycle == RecycleOption.SendToRecycleBin)
                MoveToTrash(directory, true);
            else
                Microsoft.VisualBasic.FileIO.FileSystem.DeleteDirectory(directory, showUI, recycle, onUserCancel);
        }

        private static void MoveToTrash(string path, bool isDirectory)
        {
            string fullPath = Path.GetFullPath(path).TrimEnd('/');
            string dataHome = Environment.GetEnvironmentVariable("XDG_DATA_HOME");
            if (string.IsNullOrEmpty(dataHome))
                dataHome = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), ".local", "share");
            string files = Path.Combine(dataHome, "Trash", "files");
            string info = Path.Combine(dataHome, "Trash", "info");
            Directory.CreateDirectory(files);
            Directory.CreateDirectory(info);

            string name = Path.GetFileName(fullPath);
            string extension = Path.GetExtension(name);
            for (int n = 1; ; n++)
            {
                // The info file is made first and only when its name is free: it claims the name in files/ too
                string trashName = n == 1 ? name : Path.GetFileNameWithoutExtension(name) + "." + n + extension;
                string target = Path.Combine(files, trashName);
                string infoFile = Path.Combine(info, trashName + ".trashinfo");
                if (File.Exists(target) || Directory.Exists(target))
                    continue;
                FileStream stream;
                try
                {
                    stream = new FileStream(infoFile, FileMode.CreateNew);
                }
                catch (IOException) when (File.Exists(infoFile))
                {
                    continue;
                }
                using (StreamWriter writer = new StreamWriter(stream, new UTF8Encoding(false)))
                {
                    writer.Write("[Trash Info]\nPath=" + string.Join("/", fullPath.Split('/').Select(Uri.EscapeDataString)) +
                                 "\nDeletionDate=" + DateTime.Now.ToString("yyyy-MM-ddTHH:mm:ss", CultureInfo.InvariantCulture) + "\n");
                }
                try
                {
                    if (isDirectory)
                        Directory.Move(fullPath, target);
                    else
                        File.Move(fullPath, target);
                }
                catch
                {
                    File.Delete(infoFile);
                    throw;
                }
                return;
            }
        }
    }
}
