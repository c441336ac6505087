/*
 * Adds a completed-items flag to the private and category settings kept by FTFilter. It folds all
 * three flags, plus the category names when category exclusion is on, into one string.
 * ConstructFilterHash then turns that string into a hex digest.
 */
using System;
using System.Collections.Specialized;

namespace JaldaRel.OutlookFilters
{
    public class FTTasksFilter : FTFilter
    {
        private Boolean excludeCompleted;

        public Boolean ExcludeCompleted
        {
            get
            {
                return excludeCompleted;
            }
            set
            {
                excludeCompleted = value;
            }

        }

        public FTTasksFilter(Boolean excludePrivate,
            Boolean excludeCompleted,
            Boolean excludeCategories,
            StringCollection exludedCategories) :
            base(excludePrivate,
                excludeCategories,
                exludedCategories)
        {
            this.excludeCompleted = excludeCompleted;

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
                // Example: private true, completed true and categories false give TrueTrueFalse.
                // The category list is then skipped entirely.
                hash = ExcludePrivate.ToString() + ExcludeCompleted.ToString() + ExcludeCategories.ToString();
                // ExcludedCategories yields an empty list when none was supplied, so this check
                // never reads null.
                if (ExcludeCategories && ExcludedCategories.Count > 0)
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
            // A failure during joining returns the partial string, which is still hashed.
            return hash;
        }
    }
}
