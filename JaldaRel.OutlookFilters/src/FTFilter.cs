/*
 * Base for the filter classes, holding the private and category exclusion settings that every
 * filter shares. It also turns a settings string into a lowercase hex MD5 digest. Subclasses build
 * their own settings string and pass it to ConstructFilterHash from their GetFilterHash override.
 */
using System;
using System.Collections.Specialized;
using System.Security.Cryptography;
using System.Text;


namespace JaldaRel.OutlookFilters
{
    /// <summary>
    /// Summary description for FTFilter.
    /// Basic filter
    /// </summary>
    public class FTFilter
    {
        private Boolean excludePrivate;
        private Boolean excludeCategories;
        /// <summary>
        /// May hold null when the constructor received null. The ExcludedCategories getter replaces
        /// it with an empty collection on first read.
        /// </summary>
        private StringCollection excludedCategories;

        public Boolean ExcludePrivate
        {
            get
            {
                return excludePrivate;
            }
            set
            {
                excludePrivate = value;
            }

        }

        public Boolean ExcludeCategories
        {
            get
            {
                return excludeCategories;
            }
            set
            {
                excludeCategories = value;
            }

        }

        public StringCollection ExcludedCategories
        {
            get
            {
                if (excludedCategories == null)
                {
                    excludedCategories = new StringCollection();
                }
                return excludedCategories;
            }
        }
        public FTFilter(Boolean excludePrivate,
            Boolean excludeCategories,
            StringCollection exludedCategories)
        {
            this.excludePrivate = excludePrivate;
            this.excludeCategories = excludeCategories;
            // Keeps the caller's collection object itself, so later changes the caller makes to it
            // show up in the next hash.
            this.excludedCategories = exludedCategories;

        }

        public virtual string GetFilterHash()
        {
            // The base form gives an empty string. Each subclass overrides it with its own
            // settings string.
            return string.Empty;
        }

        public string ConstructFilterHash(string hash)
        {
            try
            {
                MD5 algorithm = MD5.Create();
                // Encoding.Default depends on the platform, so category names outside ASCII can
                // give different bytes, and so different digests, on different machines.
                byte[] data = algorithm.ComputeHash(Encoding.Default.GetBytes(hash));
                StringBuilder sb = new StringBuilder();
                for (int i = 0; i < data.Length; i++)
                {
                    // Each of the 16 digest bytes becomes two lowercase hex digits, for example 10
                    // becomes 0a. The result is always 32 characters.
                    sb.Append(data[i].ToString("x2"));
                }
                return sb.ToString();
            }
            catch
            {
                // Any failure while hashing yields an empty string instead of an exception, so
                // callers must expect an empty digest.
                return string.Empty;
            }
        }
    }
}
