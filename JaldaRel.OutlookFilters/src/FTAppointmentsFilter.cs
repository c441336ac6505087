/*
 * Keeps the exclusion settings for one kind of item and reduces them to a hex digest. The
 * constructor hands the private and category settings to FTFilter and keeps the old-item flag and
 * month count here. GetFilterHash joins every setting into one string and passes it to the base
 * ConstructFilterHash, so two filters with equal settings and equal category names give the same
 * digest.
 */
using System.Collections.Specialized;

namespace JaldaRel.OutlookFilters
{
    public class FTAppointmentsFilter : FTFilter
    {
         private bool excludeOldItems;
        /// <summary>
        /// The month count enters the hash as decimal text. Nothing here checks its range, so zero
        /// or negative values are kept as given.
        /// </summary>
        private int excludedOldItemsMonthsCount;



        public bool ExcludeOldItems
        {
            get
            {
                return excludeOldItems;
            }
            set
            {
                excludeOldItems = value;
            }

        }


        public int ExcludedOldItemsMonthsCount
        {
            get
            {
                return excludedOldItemsMonthsCount;
            }
            set
            {
                excludedOldItemsMonthsCount = value;
            }

        }

        public FTAppointmentsFilter(bool excludePrivate,
            bool excludeOldItems,
            int excludedOldItemsMonthsCount,
            bool excludeCategories,
            StringCollection exludedCategories) :
            base(excludePrivate,
                excludeCategories,
                exludedCategories)
        {
            this.excludeOldItems = excludeOldItems;
            this.excludedOldItemsMonthsCount = excludedOldItemsMonthsCount;
        }
        public override string GetFilterHash()
        {
            
            return ConstructFilterHash(ConstructHashString());
        }

        private string ConstructHashString()
        {
            string hash = string.Empty;
            try
            {
                // Example: private true, old items false, 6 months, categories true and the list
                // {A, B} give TrueFalse6TrueAB before hashing.
                hash = ExcludePrivate.ToString() + ExcludeOldItems.ToString() + ExcludedOldItemsMonthsCount.ToString()  + ExcludeCategories.ToString();
                // Category names count only while category exclusion is on. ExcludedCategories
                // creates an empty list when none was given, so this Count check never reads null.
                if (ExcludeCategories && ExcludedCategories.Count > 0 )
                {
                    foreach (string categoryString in ExcludedCategories)
                    {
                        hash += categoryString;
                    }
                }
            }
            catch
            {

            }
            // If building the string throws, whatever was joined so far is returned and still
            // hashed.
            return hash;
        }
    }
}
