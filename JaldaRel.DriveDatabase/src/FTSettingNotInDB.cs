using System;

namespace JaldaRel.DriveDatabase
{
    /// <summary>
    /// An exception class which indicates, that the setting do not exist in the DB.
    /// </summary>
    public class FTSettingNotInDB : Exception
    {
        public FTSettingNotInDB()
        {

        }
    }
}
