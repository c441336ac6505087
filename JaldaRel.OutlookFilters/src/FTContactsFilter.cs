/*
 * Holds only the private and category settings inherited from FTFilter. It turns them into a hex
 * digest by building a settings string and passing it to the base ConstructFilterHash.
 */
using System.Collections.Specialized;

namespace JaldaRel.OutlookFilters
{
    public class FTContactsFilter : FTFilter
    {
        public FTContactsFilter(bool excludePrivate,
            bool excludeCategories,
            StringCollection exludedCategories) :
            base(excludePrivate,
                excludeCategories,
                exludedCategories)
        {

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
                // Example: private false, categories true and the list {Work} give FalseTrueWork.
                // With categories off the list is left out, so editing it does not change the
                // digest.
                hash = ExcludePrivate.ToString() + ExcludeCategories.ToString();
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
            return hash;
        }
    }
}
