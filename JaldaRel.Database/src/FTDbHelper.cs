using System.Data.SQLite;

namespace JaldaRel.Helpers
{
    /// <summary>
    /// Holds the shared connection to the PC database (Plug2Sync.db), opened by ModuleMains.InitDB.
    /// </summary>
    public static class FTDbHelper
    {
        public static SQLiteConnection SQLConnection { get; set; }
    }
}
