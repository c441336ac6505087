/*
 * Finds, creates and filters Outlook folders through the Redemption RDO API. A path is a
 * backslash-separated string that is first passed through
 * FTOutlookProviderHelper.PathWithoutTopName. Its remaining segments are then walked one level at
 * a time from the store's IPM root folder. Both CreateFolder overloads create missing segments,
 * retrying with numbered name suffixes up to the shared folderNameCounter bound. ApplyFilter turns
 * a settings object for the folder's item type into an AND restriction on a TableFilter, using
 * GetProperty to resolve named property tags.
 */
using System;
using System.Collections.Generic;
using Redemption;
using JaldaRel.OutlookFilters;
using JaldaRel.Log;

namespace JaldaRel.Helpers
{
    /// <summary>
    /// The folder and filter methods catch their own exceptions and report failure by returning
    /// null or by logging, so callers must check results rather than catch. GetStoreID and
    /// GetProperty have no catch of their own.
    /// </summary>
    public static class FTOutlookProvider
    {
        /// <summary>
        /// Number of Add attempts per path segment in both CreateFolder overloads. Attempt 0 uses
        /// the plain name and attempts 1 to 29 append the attempt number, so a segment Archive may
        /// become Archive1 up to Archive29. Changing this value changes the bound for every call.
        /// </summary>
        private static int folderNameCounter = 30;

        /// <summary>
        /// Returns the folder at the path, the IPM root when no segments remain after the helper
        /// call, or null when a segment is missing or any exception occurs.
        /// </summary>
        public static IRDOFolder GetFolderFromPath(RDOStore rdoStore, string folderPath)
        {
            try
            {
                folderPath = FTOutlookProviderHelper.PathWithoutTopName(folderPath);
                IRDOFolder folder = rdoStore.IPMRootFolder;
                IRDOFolder subFolder = null;
                // RemoveEmptyEntries drops empty pieces, so a path like \A\\B\ gives just the two
                // segments A and B.
                List<string> foldersList = new List<string>(folderPath.Split(new char[] { '\\' }, StringSplitOptions.RemoveEmptyEntries));
                // An empty segment list returns the root here, whereas both CreateFolder overloads
                // return null for the same input.
                if (foldersList.Count == 0)
                    return folder;
                foreach (String subFolderName in foldersList)
                {
					// Segment names carry escaped characters. %25, %2F and %5C are turned back
					// into %, / and \ in that order before the name is looked up.
					string folderNameReplaced = subFolderName.Replace("%25", "%")
						.Replace("%2F", "/").Replace("%5C", "\\");
                    // A missing child is handled either by the null check below or, if the lookup
                    // throws, by the outer catch. Both paths end in a null result.
                    subFolder = folder.Folders[folderNameReplaced];
					if (subFolder == null)
						break;
                    folder = subFolder;
                }
                // subFolder is returned rather than folder, so a break on a missing segment yields
                // null instead of the last folder found.
                return subFolder;
            }
            catch (Exception)
            {
                return null;
            }
        }

        /// <summary>
        /// Walks the path like GetFolderFromPath but adds each missing segment, returning the
        /// deepest folder or null on failure. Segment names are passed to the lookup and to Add
        /// exactly as split. An empty path returns null.
        /// </summary>
        public static IRDOFolder CreateFolder(RDOStore rdoStore, string folderPath, object folderType)
        {
            try
            {
                folderPath = FTOutlookProviderHelper.PathWithoutTopName(folderPath);
                IRDOFolder folder = rdoStore.IPMRootFolder;
                IRDOFolder subFolder = null;
                List<string> foldersList = new List<string>(folderPath.Split(new char[] { '\\' }, StringSplitOptions.RemoveEmptyEntries));
                // The first segment gets IPF.Note and middle segments keep the value from the
                // previous iteration. The last segment gets folderType, which wins even when it is
                // also the first, so a one-segment path A is created with folderType.
                object messageClass = null;
                for (int i = 0; i < foldersList.Count; i++)
                {
                    String subFolderName = foldersList[i];
                    subFolder = folder.Folders[subFolderName];
                    if (i == 0)
                        messageClass = "IPF.Note";
                    if (i == foldersList.Count - 1)
                        messageClass = folderType;
                    try
                    {
                        // If the folder already exists, the first pass only breaks. When Add
                        // throws, the empty catch moves on to the next suffixed name. If all
                        // attempts throw, subFolder stays null: on the last segment null is
                        // returned, otherwise the next lookup on a null folder throws into the
                        // outer catch.
                        for (int j = 0; j != folderNameCounter; j++)
                        {
                            try
                            {
                                if (j == 0)
                                {
                                    if (subFolder == null)
                                        subFolder = folder.Folders.Add(subFolderName, messageClass);
                                }
                                else
                                    if (subFolder == null)
                                        subFolder = folder.Folders.Add(subFolderName + j.ToString(), messageClass);
                                break;
                            }
                            catch {; }
                        }
                    }
                    catch { }
                    // Descends into the found or created folder. A null here makes the next
                    // iteration fail, so a chain breaks at its first uncreatable segment.
                    folder = subFolder;
                }
                return subFolder;
            }
            catch
            {
                return null;
            }
        }

        /// <summary>
        /// Creates the path in rdoStore while walking the same decoded segment names in
        /// sourceStore, so intermediate folders take their type from the matching source folder.
        /// Returns the deepest folder, or null on failure or for an empty path.
        /// </summary>
        public static IRDOFolder CreateFolder(RDOStore rdoStore, RDOStore sourceStore, string folderPath, object folderType)
        {
            try
            {
                folderPath = FTOutlookProviderHelper.PathWithoutTopName(folderPath);
                IRDOFolder folder = rdoStore.IPMRootFolder;
                IRDOFolder subFolder = null;
                // sourceFolder moves in step with folder. Once a segment is absent from the
                // source, it stays null for every deeper segment and the IPM.Note fallback is used
                // from then on.
                IRDOFolder sourceFolder = sourceStore.IPMRootFolder;
                IRDOFolder sourceSubFolder = null;
                List<string> foldersList = new List<string>(folderPath.Split(new char[] { '\\' }, StringSplitOptions.RemoveEmptyEntries));
                object messageClass = null;
                for (int i = 0; i < foldersList.Count; i++)
                {
                    String subFolderName = foldersList[i].Replace("%25", "%").Replace("%2F", "/").Replace("%5C", "\\");
                    subFolder = folder.Folders[subFolderName];
                    sourceSubFolder = sourceFolder != null ? sourceFolder.Folders[subFolderName] : null;
                    // The last segment always uses folderType. Other segments map the source
                    // folder's DefaultMessageClass through the helper, or fall back to IPM.Note
                    // when there is no matching source folder.
                    if (i == foldersList.Count - 1)
                        messageClass = folderType;
                    else if (sourceSubFolder != null)
                        messageClass = FTOutlookProviderHelper.GetRdoFolderTypeFromItemType(sourceSubFolder.DefaultMessageClass);
                    else
                        messageClass = "IPM.Note";
                    try
                    {
                        // Same suffix retries as the other overload, except that an
                        // UnauthorizedAccessException ends the retries at once. subFolder then
                        // stays null and the chain stops as described there.
                        for (int j = 0; j != folderNameCounter; j++)
                        {
                            try
                            {
                                if (j == 0)
                                {
                                    if (subFolder == null)
                                        subFolder = folder.Folders.Add(subFolderName, messageClass);
                                }
                                else
                                    if (subFolder == null)
                                        subFolder = folder.Folders.Add(subFolderName + j.ToString(), messageClass);
                                break;
                            }
                            catch (UnauthorizedAccessException) { break; }
                            catch { }
                        }
                    }
                    catch { }
                    folder = subFolder;
                    // Keeps the source walk aligned with the destination walk for the next
                    // segment.
                    sourceFolder = sourceSubFolder;
                }
                return subFolder;
            }
            catch
            {
                return null;
            }
        }

        /// <summary>
        /// Rebuilds tableFilter as an AND of clauses chosen by the folder's default item type and
        /// the matching settings object. The filter is applied only when at least one clause was
        /// added. A settings object of the wrong class makes the as-cast give null, and its first
        /// property read then throws. That exception is logged and not rethrown.
        /// </summary>
        public static void ApplyFilter(TableFilter tableFilter, IRDOFolder folder, object filterSettings)
        {
            try
            {
                // This return happens before Clear, so a null settings object leaves tableFilter
                // exactly as it was.
                if (filterSettings == null)
                    return;
                bool filterApplyed = false;
                rdoItemType itemType = folder.DefaultItemType;
                // After Clear and SetKind, an item type without a case below, or settings that
                // enable nothing, leaves the filter rebuilt but never restricted.
                tableFilter.Clear();
                IRestrictionAnd and = tableFilter.SetKind(RestrictionKind.RES_AND) as IRestrictionAnd;
                switch (itemType)
                {
                    case rdoItemType.olAppointmentItem:
                        FTAppointmentsFilter appSettings = filterSettings as FTAppointmentsFilter;
                        if (appSettings.ExcludePrivate)
                        {
                            IRestrictionProperty rstPr = and.Add(RestrictionKind.RES_PROPERTY) as IRestrictionProperty;
                            rstPr.relop = PropsRelop.RELOP_NE;
                            // Every enabled flag adds one clause to the AND, so an item must pass
                            // all of them. This clause keeps only items whose property with this
                            // tag is not equal to 2, and the same clause appears in every case.
                            rstPr.ulPropTag = 3538947;
                            rstPr.lpProp = 2;
                            rstPr = null;
                            filterApplyed = true;
                        }
                        if (appSettings.ExcludeOldItems)
                        {
                            IRestrictionProperty rstPr = and.Add(RestrictionKind.RES_PROPERTY) as IRestrictionProperty;
                            rstPr.relop = PropsRelop.RELOP_GE;
                            // The date property tag is resolved per call through GetProperty from
                            // a named property of this set.
                            rstPr.ulPropTag = GetProperty(folder, "{00062002-0000-0000-C000-000000000046}", 33334, 64);
                            // The cutoff comes from local time when the filter is built. With
                            // ExcludedOldItemsMonthsCount 6, only items dated at or after six
                            // months before now pass the RELOP_GE test.
                            rstPr.lpProp = DateTime.Now.AddMonths(-appSettings.ExcludedOldItemsMonthsCount);
                            filterApplyed = true;
                        }
                        if (appSettings.ExcludeCategories)
                        {
                            // Enabling category exclusion with an empty list adds nothing and does
                            // not mark the filter as applied.
                            if (appSettings.ExcludedCategories.Count > 0)
                            {
                                foreach (String item in appSettings.ExcludedCategories)
                                {
                                    // Each category adds its own NOT(content) clause, so an item
                                    // is dropped when its Keywords property matches any listed
                                    // category, ignoring case. GetProperty is called again for
                                    // every category.
                                    IRestrictionNot rstNot = and.Add(RestrictionKind.RES_NOT) as IRestrictionNot;
                                    IRestrictionContent rstCnt = rstNot.SetKind(RestrictionKind.RES_CONTENT) as IRestrictionContent;
                                    rstCnt.ulFuzzyLevel = ContentFuzzyLevel.FL_IGNORECASE;
                                    rstCnt.ulPropTag = GetProperty(folder, "{00020329-0000-0000-C000-000000000046}", "Keywords", 4126);
                                    rstCnt.lpProp = item;
                                    rstNot = null;
                                    rstCnt = null;
                                }
                                filterApplyed = true;
                            }
                        }
                        break;
                    case rdoItemType.olContactItem:
                        FTContactsFilter conSettings = filterSettings as FTContactsFilter;
                        if (conSettings.ExcludePrivate)
                        {
                            IRestrictionProperty rstPr = and.Add(RestrictionKind.RES_PROPERTY) as IRestrictionProperty;
                            rstPr.relop = PropsRelop.RELOP_NE;
                            rstPr.ulPropTag = 3538947;
                            rstPr.lpProp = 2;
                            rstPr = null;
                            filterApplyed = true;
                        }
                        if (conSettings.ExcludeCategories)
                        {
                            if (conSettings.ExcludedCategories.Count > 0)
                            {
                                foreach (String item in conSettings.ExcludedCategories)
                                {
                                    IRestrictionNot rstNot = and.Add(RestrictionKind.RES_NOT) as IRestrictionNot;
                                    IRestrictionContent rstCnt = rstNot.SetKind(RestrictionKind.RES_CONTENT) as IRestrictionContent;
                                    rstCnt.ulFuzzyLevel = ContentFuzzyLevel.FL_IGNORECASE;
                                    rstCnt.ulPropTag = GetProperty(folder, "{00020329-0000-0000-C000-000000000046}", "Keywords", 4126);
                                    rstCnt.lpProp = item;
                                    rstNot = null;
                                    rstCnt = null;
                                }
                                filterApplyed = true;
                            }
                        }
                        break;
                    case rdoItemType.olJournalItem:
                        FTJournalFilter journalSettings = filterSettings as FTJournalFilter;
                        if (journalSettings.ExcludePrivate)
                        {
                            IRestrictionProperty rstPr = and.Add(RestrictionKind.RES_PROPERTY) as IRestrictionProperty;
                            rstPr.relop = PropsRelop.RELOP_NE;
                            rstPr.ulPropTag = 3538947;
                            rstPr.lpProp = 2;
                            rstPr = null;
                            filterApplyed = true;
                        }
                        if (journalSettings.ExcludeOldItems)
                        {
                            IRestrictionProperty rstPr = and.Add(RestrictionKind.RES_PROPERTY) as IRestrictionProperty;
                            rstPr.relop = PropsRelop.RELOP_GE;
                            // Journal items test a named property from a different property set
                            // than appointments for their date cutoff.
                            rstPr.ulPropTag = GetProperty(folder, "{0006200A-0000-0000-C000-000000000046}", 34566, 64);
                            rstPr.lpProp = DateTime.Now.AddMonths(-journalSettings.ExcludedOldItemsMonthsCount);
                            filterApplyed = true;
                        }
                        if (journalSettings.ExcludeCategories)
                        {
                            if (journalSettings.ExcludedCategories.Count > 0)
                            {
                                foreach (String item in journalSettings.ExcludedCategories)
                                {
                                    IRestrictionNot rstNot = and.Add(RestrictionKind.RES_NOT) as IRestrictionNot;
                                    IRestrictionContent rstCnt = rstNot.SetKind(RestrictionKind.RES_CONTENT) as IRestrictionContent;
                                    rstCnt.ulFuzzyLevel = ContentFuzzyLevel.FL_IGNORECASE;
                                    rstCnt.ulPropTag = GetProperty(folder, "{00020329-0000-0000-C000-000000000046}", "Keywords", 4126);
                                    rstCnt.lpProp = item;
                                    rstNot = null;
                                    rstCnt = null;
                                }
                                filterApplyed = true;
                            }
                        }
                        break;
                    case rdoItemType.olMailItem:
                        FTMailsFilter mailSettings = filterSettings as FTMailsFilter;
                        if (mailSettings.ExcludePrivate)
                        {
                            IRestrictionProperty rstPr = and.Add(RestrictionKind.RES_PROPERTY) as IRestrictionProperty;
                            rstPr.relop = PropsRelop.RELOP_NE;
                            rstPr.ulPropTag = 3538947;
                            rstPr.lpProp = 2;
                            rstPr = null;
                            filterApplyed = true;
                        }
                        if (mailSettings.ExcludeOldItems)
                        {
                            IRestrictionProperty rstPr = and.Add(RestrictionKind.RES_PROPERTY) as IRestrictionProperty;
                            rstPr.relop = PropsRelop.RELOP_GE;
                            // Mail items compare against a fixed property tag instead of resolving
                            // a named property.
                            rstPr.ulPropTag = 235274304;
                            rstPr.lpProp = DateTime.Now.AddMonths(-mailSettings.ExcludedOldItemsMonthsCount);
                            filterApplyed = true;
                        }
                        if (mailSettings.ExcludeCategories)
                        {
                            if (mailSettings.ExcludedCategories.Count > 0)
                            {
                                foreach (String item in mailSettings.ExcludedCategories)
                                {
                                    IRestrictionNot rstNot = and.Add(RestrictionKind.RES_NOT) as IRestrictionNot;
                                    IRestrictionContent rstCnt = rstNot.SetKind(RestrictionKind.RES_CONTENT) as IRestrictionContent;
                                    rstCnt.ulFuzzyLevel = ContentFuzzyLevel.FL_IGNORECASE;
                                    rstCnt.ulPropTag = GetProperty(folder, "{00020329-0000-0000-C000-000000000046}", "Keywords", 4126);
                                    rstCnt.lpProp = item;
                                    rstNot = null;
                                    rstCnt = null;
                                }
                                filterApplyed = true;
                            }
                        }
                        break;
                    case rdoItemType.olTaskItem:
                        FTTasksFilter taskSettings = filterSettings as FTTasksFilter;
                        // Task completion is tested through a named property resolved with type 3.
                        // Items whose value equals 2 are dropped.
                        if (taskSettings.ExcludeCompleted)
                        {
                            IRestrictionProperty rstPr = and.Add(RestrictionKind.RES_PROPERTY) as IRestrictionProperty;
                            rstPr.relop = PropsRelop.RELOP_NE;
                            rstPr.ulPropTag = GetProperty(folder, "{00062003-0000-0000-C000-000000000046}", 33025, 3);
                            rstPr.lpProp = 2;
                            rstPr = null;
                            filterApplyed = true;
                        }
                        if (taskSettings.ExcludePrivate)
                        {
                            IRestrictionProperty rstPr = and.Add(RestrictionKind.RES_PROPERTY) as IRestrictionProperty;
                            rstPr.relop = PropsRelop.RELOP_NE;
                            rstPr.ulPropTag = 3538947;
                            rstPr.lpProp = 2;
                            rstPr = null;
                            filterApplyed = true;
                        }
                        if (taskSettings.ExcludeCategories)
                        {
                            if (taskSettings.ExcludedCategories.Count > 0)
                            {
                                foreach (String item in taskSettings.ExcludedCategories)
                                {
                                    IRestrictionNot rstNot = and.Add(RestrictionKind.RES_NOT) as IRestrictionNot;
                                    IRestrictionContent rstCnt = rstNot.SetKind(RestrictionKind.RES_CONTENT) as IRestrictionContent;
                                    rstCnt.ulFuzzyLevel = ContentFuzzyLevel.FL_IGNORECASE;
                                    rstCnt.ulPropTag = GetProperty(folder, "{00020329-0000-0000-C000-000000000046}", "Keywords", 4126);
                                    rstCnt.lpProp = item;
                                    rstNot = null;
                                    rstCnt = null;
                                }
                                filterApplyed = true;
                            }
                        }
                        break;
                }
                // Restrict runs only when a clause was added, so an empty AND is never applied.
                if (filterApplyed)
                    tableFilter.Restrict();
            }
            catch (Exception e){
                // Only the message is logged. The exception type and stack are discarded, and the
                // caller gets no signal of failure.
                FTLog.Error(e.Message);
            }
        }

        /// <summary>
        /// Returns the store's EntryID, or null for a null store without touching it.
        /// </summary>
        public static string GetStoreID(IRDOStore store)
        {
            if (store != null)
                return store.EntryID;
            return null;
        }

        /// <summary>
        /// Resolves a named property, given by a numeric ID within the guid property set, to a tag,
        /// then ORs in the type value. For example, if the lookup returned 0x80AB0000 and typeID
        /// were 3, the result would be 0x80AB0003. The OR assumes that the returned low bits hold
        /// nothing that conflicts with typeID.
        /// </summary>
        public static int GetProperty(IRDOFolder folder, string guid, int propID, int typeID)
        {
            return folder.GetIDsFromNames(guid, propID) | typeID;
        }

        /// <summary>
        /// Same as the numeric overload, but the named property is identified by a string name, as
        /// ApplyFilter does with Keywords.
        /// </summary>
        public static int GetProperty(IRDOFolder folder, string guid, string propID, int typeID)
        {
            return folder.GetIDsFromNames(guid, propID) | typeID;
        }
    }
}
