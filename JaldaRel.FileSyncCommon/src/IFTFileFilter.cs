/*
 * A contract for deciding, for each FileInfo, whether that file is filtered.
 */
#region Using Directives

using System.IO;

#endregion

namespace JaldaRel.FileSyncCommon
{
    public interface IFTFileFilter
    {
        bool IsFiltered(FileInfo file);
    }
}
