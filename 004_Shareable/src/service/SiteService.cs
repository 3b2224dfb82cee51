/*
 * Gives the rest of the program one place to store and read per-site text items, and to expand
 * tokens found inside that text. Every database read and write goes through a single
 * PersistSiteDao. Text lookups instead go through siteDictionary, a cache of key-to-text maps for
 * each site that getMapBySiteId fills on demand through reloadSiteIds. getTextByUnformattedText
 * stores the admin flag and the site id on the instance before running regex replacements. The
 * match callbacks getValueByKey and getQueryString read those fields later, and getValueByKey can
 * re-enter getTextByUnformattedText to expand nested tokens.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text.RegularExpressions;
using System.Web;
using Shareable;
using Shareable.domain;
using Shareable.dao;

namespace Shareable.service {
    /// <summary>
    /// Business logic for Site
    /// </summary>
    public class SiteService {
        private PersistSiteDao dao;

        // key = siteId, value = dictionary
        private Dictionary<int, Dictionary<string, string>> siteDictionary;

        /// <summary>
        /// Both fields are written only by getTextByUnformattedText and read by the regex callbacks
        /// during that same call. They are shared instance state, so the most recent call's values
        /// apply.
        /// </summary>
        private bool isAdmin;
        private int currentSiteId;

        /// <summary>
        /// Constructor
        /// </summary>
        public SiteService(string connectionString, string connectionType) {
            // The cache starts empty, so the first text lookup for any site reads from the
            // database.
            this.dao = new PersistSiteDao(connectionString, connectionType);
            this.siteDictionary = new Dictionary<int, Dictionary<string, string>>();
        }

        #region Site Item
        /// <summary>
        /// For a new item, the id returned by the dao is written back into the same object before
        /// it is returned. Saving never refreshes siteDictionary, so cached text stays stale until
        /// that site is reloaded.
        /// </summary>
        public SiteItem saveSiteItem(SiteItem siteItem, bool saveAsNew) {
            if (saveAsNew) {
                siteItem.setId(this.dao.addSiteItem(siteItem));
            } else {
                this.dao.updateSiteItem(siteItem);
            }
            return siteItem;
        }

        public SiteItem getSiteItem(int siteItemId) {
            return this.dao.readSiteItem(siteItemId);
        }

        public SiteItem[] getSiteItemsBySiteId(int siteId) {
            return this.dao.readSiteItemsBySiteIds(new int[] { siteId });
        }

        /// <summary>
        /// Returns true once at least one add succeeds, so a partial copy still returns true, and
        /// an empty source site returns false. With overwriteData set, only target items whose keys
        /// match a source key are deleted first. Other target keys stay untouched.
        /// </summary>
        public bool copySiteItems(int oldSiteId, int newSiteId, bool overwriteData) {

            var result = false;
            var siteItems = this.getSiteItemsBySiteId(oldSiteId);

            if (overwriteData) {
                foreach (var siteItem in siteItems) {
                    this.deleteSiteItemBySiteIdAndKey(newSiteId, siteItem.getKey());
                }
            }

            foreach (var siteItem in siteItems) {
                // Each add is attempted on its own, and any exception is swallowed, so one failing
                // item does not stop the rest.
                try {
                    this.addSiteItem(newSiteId, siteItem.getKey(), siteItem.getText());
                    result = true;
                } catch {
                }
            }

            return result;
        }

        public SiteItem addSiteItem(int siteId, string key, string value) {
            var siteItem = new SiteItem();
            siteItem.setSiteId(siteId);
            siteItem.setKey(key);
            siteItem.setText(value);
            // DateTime.Now is read twice, in local time, so the creation and modification stamps
            // can differ by the time between the two calls.
            siteItem.setDateCreation(DateTime.Now);
            siteItem.setDateModification(DateTime.Now);

            return this.saveSiteItem(siteItem, true);
        }

        public void deleteSiteItem(int siteItemId) {
            this.dao.deleteSiteItem(siteItemId);
        }
        
        public void deleteSiteItemBySiteIdAndKey(int siteId, string key) {
            this.dao.deleteSiteItem(siteId, key);
        }

        public SiteItem getSiteItemBySiteIdAndKey(int siteId, string key) {
            return this.dao.readSiteItem(siteId, key);
        }

        /// <summary>
        /// Reads through the cache rather than the database. A missing key yields an empty string,
        /// not null.
        /// </summary>
        public string getTextBySiteIdAndKey(int siteId, string key) {
            var result = "";
            var dict = this.getMapBySiteId(siteId, false);

            if (dict != null && dict.ContainsKey(key)) {
                result = dict[key];
            }
            return result;
        }

        public string getTextByUnformattedText(string text) {
            // Uses non-admin mode with the fixed site id 22.
            return this.getTextByUnformattedText(text, false, 22);
        }

        public string getTextByUnformattedText(string text, bool isAdmin, int currentSiteId) {
            this.isAdmin = isAdmin;
            this.currentSiteId = currentSiteId;

            text = text.Replace("", "");

            // A site id of 0 skips the {siteId} substitution, leaving that token in the text.
            var containsCurrentSiteId = this.currentSiteId != 0;

            if (containsCurrentSiteId) {
                text = text.Replace("{siteId}", this.currentSiteId.ToString());
            }

            var result = text;

            // Each regex pass runs only when its token prefix is present. Passes run in order, and
            // each works on the output of the previous one.
            var containsTokenSiteUrl = result.Contains("{siteUrl:");
            if (containsTokenSiteUrl) {
                var regex = new Regex(@"");
                result = regex.Replace(result, new MatchEvaluator(this.getQueryString));
            }

            var containsTokenSiteItems = result.Contains("{siteItems:");
            if (containsTokenSiteItems) {
                var regex = new Regex("");
                // getValueByKey may call this method again for nested tokens, rewriting isAdmin
                // and currentSiteId with the same values.
                result = regex.Replace(result, new MatchEvaluator(this.getValueByKey));
            }

            var containsTokenSiteId = result.Contains("");
            if (containsTokenSiteId) {
                var regex = new Regex("");
                result = regex.Replace(result, new MatchEvaluator(this.getQueryString));
            }
            return result;
        }

        #endregion Site Item
        #region Site
        
        /// <summary>
        /// A new site returns the id produced by the dao. An update returns the site's own id
        /// unchanged.
        /// </summary>
        public int saveSite(Site site, bool saveAsNew) {
            var result = 0;

            if (saveAsNew) {
                result = this.saveSiteAsNew(site);
            } else {
                result = site.getId();
                this.saveSiteAsUpdate(site);
            }
            return result;
        }

        private int saveSiteAsNew(Site site) {
            return this.dao.addSite(site);
        }

        private int[] saveSiteAsNew(Site[] sites) {
            return this.dao.addSites(sites);
        }

        private void saveSiteAsUpdate(Site site) {
            this.dao.updateSite(site);
        }

        /// <summary>
        /// Deleting sites does not touch siteDictionary, so cached text for removed sites remains
        /// until reloadSiteIds is called for them.
        /// </summary>
        public void deleteAllSites() {
            this.dao.deleteSites();
        }

        public void deleteSite(int siteId) {
            this.dao.deleteSite(siteId);
        }

        public void deleteSites(int[] siteIds) {
            this.dao.deleteSites(siteIds);
        }

        public Site getSite(int siteId) {
            return this.dao.readSite(siteId);
        }

        public Site[] getSites(int[] siteIds) {
            return this.dao.readSites(siteIds);
        }

        public Site[] getAllSites() {
            return this.dao.readSites();
        }
        #endregion Site

        /// <summary>
        /// Uses capture group 1 as the key. Any exception during the lookup yields an empty string.
        /// </summary>
        private string getQueryString(Match m) {
            var data = "";
            try {
                var key = m.Groups[1].Value;
                data = Methods.getQueryString(key);                
            } catch {
            }
            return data;
        }

        /// <summary>
        /// Only a key containing a pipe is resolved. It is split so that the first part gives the
        /// site id and the second part gives the key within that site's cached map. Any exception
        /// in this block, such as too few parts or no current HTTP request, is swallowed, leaving
        /// value as assigned so far.
        /// </summary>
        private string getValueByKey(Match m) {
            var key = m.Groups[1].Value;
            var value = "";
            var ary = new string[0];
            Dictionary<string, string> map;
            string[] urlExpressions;
            string replacer;
            if (key.Contains("|")) {
                ary = Methods.split(key, "");
                try {
                    var siteId = Methods.parseInt(ary[0]);
                    map = this.getMapBySiteId(siteId, false);
                    var valueKey = ary[1];
                    if (map.ContainsKey(valueKey)) {
                        value = map[valueKey];
                        if (valueKey.Contains("")) {
                            urlExpressions = this.getTextBySiteIdAndKey(22, "").Split(new string[] { "", "" }, StringSplitOptions.None);
                            foreach (var ex in urlExpressions) {
                                if(ex.StartsWith(""))
                                    continue;
                                // The request URL is lowercased before the test, so expressions
                                // match only if they are written in lowercase. The first match
                                // clears the value and ends the loop.
                                if ( HttpContext.Current.Request.Url.ToString().ToLower().Contains(ex)) {
                                    value = "";
                                    break;
                                }
                            }
                        } else {
                            if (value.Contains("")) {
                                if (this.isAdmin) {
                                    replacer = this.getTextBySiteIdAndKey(22, "");
                                    replacer = replacer.Replace("", siteId.ToString());
                                    replacer = replacer.Replace("", valueKey);
                                    value = value.Replace("", replacer);
                                } else {
                                    value = value.Replace("", "");
                                }
                            }
                        }
                    }
                } catch (Exception) {
                }
            }
            if (value.Contains("")) {
                value = value.Replace("", "");
            }

            if (value.Contains("")) {
                // Expands tokens inside the looked-up text with the same admin flag and site id,
                // so nested values resolve recursively.
                value = this.getTextByUnformattedText(value, this.isAdmin, this.currentSiteId);
            }

            return value;
        }

        /// <summary>
        /// A site missing from the cache forces a reload. If the site has no items, the reload
        /// caches nothing, so a new empty map is returned uncached and each later call reads the
        /// database again.
        /// </summary>
        public Dictionary<string, string> getMapBySiteId(int siteId, bool reloadDatabase) {
            if (!this.siteDictionary.ContainsKey(siteId)) {
                reloadDatabase = true;
            }

            if (reloadDatabase) {
                this.reloadSiteIds(new int[] { siteId });
            }

            Dictionary<string, string> result = null;
            if (this.siteDictionary.ContainsKey(siteId)) {
                result = this.siteDictionary[siteId];
            } else {
                result = new Dictionary<string, string>();
            }
            return result;
        }

        public void reloadSiteId(int siteId) {
            this.reloadSiteIds(new int[] { siteId });
        }

        /// <summary>
        /// A null array does nothing. Requested ids are removed before reading, so a site whose
        /// items are now gone stays absent. Example: ids [5] with items (5,a,x) and (5,b,y) gives
        /// siteDictionary[5] = {a:x, b:y}.
        /// </summary>
        public void reloadSiteIds(int[] siteIds) {
            if (siteIds != null) {
                foreach (var siteId in siteIds) {
                    this.siteDictionary.Remove(siteId);
                }

                var siteItems = this.dao.readSiteItemsBySiteIds(siteIds);

                var tmpDict = new Dictionary<int, Dictionary<string, string>>();
                Dictionary<string, string> map = null;
                foreach (var siteItem in siteItems) {
                    var tmpSiteId = siteItem.getSiteId();
                    if (tmpDict.ContainsKey(tmpSiteId)) {
                        map = tmpDict[tmpSiteId];
                    } else {
                        map = new Dictionary<string, string>();
                    }
                    // A second item with the same key for one site throws here, after the
                    // requested ids have already been removed from the cache.
                    map.Add(siteItem.getKey(), siteItem.getText());
                    tmpDict.Remove(tmpSiteId);
                    tmpDict.Add(tmpSiteId, map);
                }

                foreach (var siteId in tmpDict.Keys) {
                    // The earlier removal of each requested id stops this Add from meeting an
                    // existing key for those ids.
                    this.siteDictionary.Add(siteId, tmpDict[siteId]);
                }
            }
        }
    }
}
