/*
 * Tests FTOutlookProvider against new PST stores opened through Redemption. Four tests check that
 * ApplyFilter drops private mails, old appointments, items in an excluded category and completed
 * tasks from a MAPI table. One theory checks that CreateFolder builds nested folders that
 * GetFolderFromPath finds again. Each call to NewStore opens its own new PST file, so no test sees
 * another test's items. AddItem writes raw properties by tag, and FilteredSubjects reads the
 * filtered table back as a sorted list of subjects.
 */
using System;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.IO;
using JaldaRel.Helpers;
using JaldaRel.OutlookFilters;
using Redemption;
using Xunit;

namespace JaldaRel.Helpers.Tests
{
    public class OutlookProviderTests
    {
        /// <summary>
        /// The normalized-subject string property. FilteredSubjects uses it as the only column and
        /// as the sort key.
        /// </summary>
        private const int NormalizedSubject = 0x0E1D001F;

        private static RDOStore NewStore()
        {
            // A Guid file name gives every call a new, empty store.
            string path = Path.Combine(Path.GetTempPath(), "p2s-tests", Guid.NewGuid().ToString("N") + ".pst");
            Directory.CreateDirectory(Path.GetDirectoryName(path));
            return new RDOSession().LogonPstStore(path);
        }

        private static void AddItem(RDOFolder folder, string subject, params object[] tagsAndValues)
        {
            // The item is added as "IPM.Note" and then given the folder's default class, so
            // calendar, contact and task folders receive items of their own kind.
            RDOMail item = folder.Items.Add("IPM.Note");
            item.MessageClass = folder.DefaultMessageClass;
            item.Subject = subject;
            // tagsAndValues is read as pairs of a property tag followed by its value. Each value
            // is written through the item's indexer before the single Save.
            for (int i = 0; i < tagsAndValues.Length; i += 2)
                item[tagsAndValues[i]] = tagsAndValues[i + 1];
            item.Save();
        }

        // The table as FTOutlookFoldersSync reads it: filter, columns, sort, then the rows.
        private static List<string> FilteredSubjects(RDOFolder folder, object filter)
        {
            MAPITable table = folder.Items.MAPITable;
            FTOutlookProvider.ApplyFilter(table.Filter, folder, filter);
            table.Columns = new int[] { NormalizedSubject };
            table.Sort(new int[] { NormalizedSubject }, new bool[] { false });
            table.GoToFirst();
            List<string> subjects = new List<string>();
            // GetRow returns null once it passes the last row, which ends the loop.
            for (Array row = table.GetRow(); row != null; row = table.GetRow())
                subjects.Add((string)row.GetValue(0));
            return subjects;
        }

        private static StringCollection Categories(params string[] names)
        {
            StringCollection c = new StringCollection();
            c.AddRange(names);
            return c;
        }

        [Fact]
        public void ExcludePrivate_DropsPrivateMails()
        {
            RDOFolder mail = NewStore().IPMRootFolder.Folders.Add("Mail", "IPF.Note");
            // The two items differ only in this property, 0 against 2. The filter built with a
            // first argument of true drops only the item with 2.
            AddItem(mail, "open", 0x00360003, 0);
            AddItem(mail, "private", 0x00360003, 2);

            Assert.Equal(new[] { "open" }, FilteredSubjects(mail, new FTMailsFilter(true, false, 0, false, null)));
        }

        [Fact]
        public void ExcludeOldItems_DropsAppointmentsThatEndedBeforeTheCutoff()
        {
            RDOFolder calendar = NewStore().IPMRootFolder.Folders.Add("Calendar", (int)rdoDefaultFolders.olFolderCalendar);
            // GetProperty turns a property set GUID, an ID and a type into a tag on this folder's
            // store. Named-property tags are assigned per store, so the tag is looked up for each
            // new store.
            int clipEnd = FTOutlookProvider.GetProperty(calendar, "{00062002-0000-0000-C000-000000000046}", 33334, 64);
            AddItem(calendar, "old", clipEnd, DateTime.Now.AddMonths(-7));
            AddItem(calendar, "recent", clipEnd, DateTime.Now.AddMonths(-1));

            // Worked example: with a 6-month cutoff, the item whose end is 7 months back is
            // dropped and the one 1 month back is kept.
            Assert.Equal(new[] { "recent" }, FilteredSubjects(calendar, new FTAppointmentsFilter(false, true, 6, false, null)));
        }

        [Fact]
        public void ExcludeCategories_DropsItemsInTheCategoryIgnoringCase()
        {
            RDOFolder contacts = NewStore().IPMRootFolder.Folders.Add("Contacts", "IPF.Contact");
            int keywords = FTOutlookProvider.GetProperty(contacts, "{00020329-0000-0000-C000-000000000046}", "Keywords", 4126);
            // Keywords holds an array of strings, so a single item can carry several categories.
            AddItem(contacts, "a work", keywords, new[] { "Work" });
            AddItem(contacts, "b workshop", keywords, new[] { "Workshop" });
            AddItem(contacts, "c none");
            AddItem(contacts, "d home and work", keywords, new[] { "Home", "WORK" });

            // Excluding "work" drops "Work", and also drops "WORK" even when it sits beside
            // "Home". It keeps "Workshop", so the match is on whole names and ignores case. Rows
            // come back sorted by subject, hence the a to d prefixes.
            Assert.Equal(new[] { "b workshop", "c none" },
                FilteredSubjects(contacts, new FTContactsFilter(false, true, Categories("work"))));
        }

        [Fact]
        public void ExcludeCompleted_DropsCompletedTasks()
        {
            RDOFolder tasks = NewStore().IPMRootFolder.Folders.Add("Tasks", "IPF.Task");
            int status = FTOutlookProvider.GetProperty(tasks, "{00062003-0000-0000-C000-000000000046}", 33025, 3);
            // The filter built with a second argument of true drops the item with status 2 and
            // keeps the one with 1.
            AddItem(tasks, "done", status, 2);
            AddItem(tasks, "in progress", status, 1);

            Assert.Equal(new[] { "in progress" }, FilteredSubjects(tasks, new FTTasksFilter(false, true, false, null)));
        }

        [Theory]
        [InlineData("A/B")]
        [InlineData("Sale 50%")]
        public void CreateFolder_MakesNestedFoldersThatGetFolderFromPathFinds_NameWithAnEscapedCharacter(string name)
        {
            RDOStore source = NewStore();
            RDOFolder sourceFolder = source.IPMRootFolder.Folders.Add("Inbox", "IPF.Note")
                .Folders.Add(name, "IPF.Note").Folders.Add("C", "IPF.Contact");
            RDOStore target = NewStore();
            // The type comes from the innermost folder's message class, which is a contact folder
            // here. CreateFolder must therefore make the last folder a contact folder, as the
            // item-type assertion confirms.
            object type = FTOutlookProviderHelper.GetRdoFolderTypeFromItemType(sourceFolder.DefaultMessageClass);

            // CreateFolder is given both stores and the source path, and creates in the target
            // store whatever is missing along that path.
            IRDOFolder created = FTOutlookProvider.CreateFolder(target, source, sourceFolder.FolderPath, type);
            IRDOFolder found = FTOutlookProvider.GetFolderFromPath(target, sourceFolder.FolderPath);
            // A second call with the same path must return the existing folder rather than a
            // duplicate, which the matching entry IDs check.
            IRDOFolder again = FTOutlookProvider.CreateFolder(target, source, sourceFolder.FolderPath, type);

            // The paths are compared without their first part, since the two stores' top names
            // differ.
            Assert.Equal(FTOutlookProviderHelper.PathWithoutTopName(sourceFolder.FolderPath), FTOutlookProviderHelper.PathWithoutTopName(created.FolderPath));
            Assert.Equal(rdoItemType.olContactItem, created.DefaultItemType);
            Assert.Equal(created.EntryID, found.EntryID);
            Assert.Equal(created.EntryID, again.EntryID);
            // A path one level below anything that was created gives null, not a new folder.
            Assert.Null(FTOutlookProvider.GetFolderFromPath(target, sourceFolder.FolderPath + "\\Missing"));
        }
    }
}
