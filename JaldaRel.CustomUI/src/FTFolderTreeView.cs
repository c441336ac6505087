/*
 * Shows the machine's drives and their non-hidden folders as a tree that loads one level ahead of
 * what the user has opened. Each time the parent's visibility changes, the tree gets a fresh image
 * list and, if visible, is rebuilt under a single "My Computer" root with one node per drive.
 * Every drive and folder node keeps its full path in Tag, and OnAfterExpand reads those paths to
 * load the children of each node that has just been shown. LoadDir fills a node only while it is
 * empty, so repeated expands add no duplicates.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using JaldaRel.FileSyncCommon;
using Microsoft.VisualBasic.Devices;
using System.IO;

namespace JaldaRel.CustomUI
{
    public class FTFolderTreeView : TreeView
    {
        public FTFolderTreeView()
        {
            DoubleBuffered = true;
        }

        protected override void OnParentVisibleChanged(EventArgs e)
        {
            base.OnParentVisibleChanged(e);

            // A new list is made on every call, even when the tree is hidden, so icons are looked
            // up again on each rebuild.
            ImageList = new ImageList();
            ImageList.ColorDepth = ColorDepth.Depth32Bit;

            if (Visible)
            {
                Nodes.Clear();
                // Key and text are both "My Computer", so the node's Name also serves as its image
                // key below.
                TreeNode rootNode = Nodes.Add("My Computer", "My Computer");
                AddDisksInformation(rootNode);
                rootNode.Expand();
            }
        }

        void AddDisksInformation(TreeNode rootNode)
        {
            Computer computer = new Computer();
            FTSysImageList sil = new FTSysImageList();
            sil.ImageListSize = SysImageListSize.smallIcons;
            try
            {
                if (!ImageList.Images.ContainsKey(rootNode.Name))
                {
                    ImageList.Images.Add(rootNode.Name, sil.Icon(sil.IconIndex(rootNode.Name)));
                }
            }
            catch
            {
                // If the icon lookup throws, a shared "undefined" entry is added once, under its
                // own key rather than the node's.
                if (!ImageList.Images.ContainsKey("undefined"))
                {
                    ImageList.Images.Add("undefined", sil.Icon(3));
                }
            }
            rootNode.ImageKey = rootNode.Name;
            rootNode.SelectedImageKey = rootNode.ImageKey;

            string volumeAndDriveName;
            TreeNode diskNode;
            foreach (var disk in computer.FileSystem.Drives)
            {
                volumeAndDriveName = string.Empty;
                if (disk.IsReady && !string.IsNullOrEmpty(disk.VolumeLabel))
                {
                    volumeAndDriveName = string.Format("{0} ({1})", disk.VolumeLabel, disk.Name);
                }
                else
                {
                    volumeAndDriveName = disk.Name;
                }
                // Trims a trailing backslash, so an unlabeled drive "C:\" is shown as "C:".
                volumeAndDriveName = volumeAndDriveName.TrimEnd(new[] { '\\' });

                try
                {
                    if (!ImageList.Images.ContainsKey(disk.Name))
                    {
                        ImageList.Images.Add(disk.Name, sil.Icon(sil.IconIndex(disk.Name)));
                    }
                }
                catch
                {
                    if (!ImageList.Images.ContainsKey("undefined"))
                    {
                        ImageList.Images.Add("undefined", sil.Icon(3));
                    }
                }

                diskNode = new System.Windows.Forms.TreeNode();
                diskNode.Tag = disk.RootDirectory.FullName;
                diskNode.ImageKey = disk.Name;
                diskNode.SelectedImageKey = diskNode.ImageKey;
                diskNode.Name = disk.Name;
                diskNode.Text = volumeAndDriveName;
                // Drives that are not ready get no children here; if such a drive is reached again
                // on expand, LoadDir swallows the failure.
                if (disk.IsReady)
                {
                    LoadDir(disk.Name, diskNode);
                }

                rootNode.Nodes.Add(diskNode);
            }
        }

        protected override void OnAfterExpand(TreeViewEventArgs e)
        {
            base.OnAfterExpand(e);

            try
            {
                 Cursor = Cursors.WaitCursor;
                 SuspendLayout();
                
                // Loads the grandchildren of the expanded node, since its direct children were
                // already filled on the earlier pass.
                foreach (TreeNode child in e.Node.Nodes)
                {
                    LoadDir(child.Tag.ToString(), child);
                }
            }
            catch(Exception)
            {
                throw;
            }
            finally
            {
                Cursor = Cursors.Default;
                ResumeLayout();
            }
        }

        /// <summary>
        /// Adds the direct, non-hidden subfolders of path as children of node, each named by the
        /// text after its last backslash (C:\Users\Docs gives Docs) and tagged with its full path.
        /// Any exception, such as a denied folder, is swallowed, and node keeps whatever was added
        /// before it.
        /// </summary>
        void LoadDir(string path, TreeNode node)
        {
            try
            {
                Computer computer = new Computer();
                int lastSlash = 0;
                if (node.Nodes.Count == 0)
                {
                    foreach (var folder in computer.FileSystem.GetDirectories(path))
                    {
                        DirectoryInfo di = new DirectoryInfo(folder);
                        if (di.Exists && ((di.Attributes & FileAttributes.Hidden) != FileAttributes.Hidden))
                        {
                            lastSlash = folder.LastIndexOf("\\");
                            node.Nodes.Add(folder.Substring(lastSlash + 1, folder.Length - lastSlash - 1));
                            node.LastNode.Tag = folder;
                            // Index 0 is the first image added to the current list, which is
                            // either the root's icon or the "undefined" fallback.
                            node.LastNode.ImageIndex = 0;
                        }
                    }
                }
            }
            catch
            {
            }
        }
    }
}
