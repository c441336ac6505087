/*
 * Checks that FTTasksFilter.GetFilterHash gives equal hashes for equal settings. It also checks
 * that the hash changes when the excluded categories change or when one of the flags changes.
 */
using System.Collections.Specialized;
using JaldaRel.OutlookFilters;
using Xunit;

namespace JaldaRel.OutlookFilters.Tests
{
    public class FilterHashTests
    {
        private static FTTasksFilter TasksFilter(params string[] categories)
        {
            StringCollection c = new StringCollection();
            c.AddRange(categories);
            // Builds the filter with the arguments false, true, true and the given categories. The
            // last assertion varies only the second of these.
            return new FTTasksFilter(false, true, true, c);
        }

        // The hash is stored with each folder pair; a folder is only skipped while it is unchanged.
        [Fact]
        public void GetFilterHash_IsStableAndChangesWithTheExcludedCategories()
        {
            Assert.Equal(TasksFilter("Work").GetFilterHash(), TasksFilter("Work").GetFilterHash());
            Assert.NotEqual(TasksFilter("Work").GetFilterHash(), TasksFilter("Home").GetFilterHash());
            // Same categories but the second argument set to false must hash differently, so the
            // flags feed the hash as well as the categories.
            Assert.NotEqual(TasksFilter("Work").GetFilterHash(), new FTTasksFilter(false, false, true, TasksFilter("Work").ExcludedCategories).GetFilterHash());
        }
    }
}
