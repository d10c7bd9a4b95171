/*
 * Watches visible browser windows and redirects any whose url the current plan forbids to a fixed
 * block page. A shared instance subscribes to AppWatcher.AppVisible in its constructor. Block or
 * Allow install wildcard patterns and start watching, and Clear stops watching and empties the
 * lists. Each AppVisible event runs one step of a per-browser state machine whose state
 * BrowserStateManager keeps between events: fullscreen and modal windows are dealt with first,
 * typing in the address bar is waited out, and a redirect that has not shown yet is rechecked in
 * TITLE_WAIT. UrlComparer and WildcardRegexConverter do the url matching.
 */
using NordeDor.Common;
using NordeDor.Interop;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text.RegularExpressions;
using WinOSServices.Applications;

namespace NordeDor.Monitor.Features.UrlBlock
{
    public class UrlBlocker
    {
        /// <summary>
        /// Created on first access to Instance with the default AppWatcher and a fresh state
        /// manager, or replaced through _SetInstanceForUnitTests.
        /// </summary>
        static UrlBlocker m_instance;

        /** Used to access our singleton instance.
         * @return Instance of ourselves.
         */
        public static UrlBlocker Instance
        {
            get
            {
                if (m_instance == null)
                    m_instance = new UrlBlocker();
                return m_instance;
            }
        }

        // The time we remain in a state of typing in the address bar after transitioning to that state.
        // Updated by transitioning from typing to some other state, at which time the timer is started.
        private int isTypingTimeout = 1750;

        /// <summary>
        /// SetUrl sends a blocked browser to this address. The domain on the next line is what
        /// IsBlocked, ShouldBlockByTitle and EstimateBlockedFromTitle look for to tell that the
        /// redirect has landed.
        /// </summary>
        private string blockerUrl = "http://blocked.example";
        private string blockerUrlDomain = "blocked.example";

        /// <summary>
        /// These are lower-case patterns matched against page titles. rNewTab is tested on the
        /// lower-cased title and the other three on the title as is. The unescaped dot in rExp
        /// matches any one character.
        /// </summary>
        private string rNewTab = "new tab";
        private string rExp = "page can.t be displayed";
        private string rExpOld = "cannot display the webpage";
        private string rExpFF = "problem loading page";

        /// <summary>
        /// These are public fields that can be replaced from outside; _time supplies every UtcNow
        /// reading used by the two wait timers.
        /// </summary>
        public UrlComparer _comparer = new UrlComparer();
        public WildcardRegexConverter _converter = new WildcardRegexConverter();
        public TimeLord _time = new TimeLord();

        /// <summary>
        /// This is the watcher raising AppVisible and the token returned by its StartWatching; a
        /// non-null token means watching is on.
        /// </summary>
        AppWatcher appWatcher;
        AppWatcherCompletionToken stopToken;
        
        private bool _isHighDpi;
        public bool IsHighDpi => _isHighDpi;

        private bool _isDpiAware;
        public bool IsDpiAware => _isDpiAware;

        private BrowserStateManager stateManager;

        /// <summary>
        /// Both arguments are optional: a null watcher falls back to AppWatcher.Instance and a null
        /// manager to a new one. Subscribing here does not start watching, which waits for
        /// activate. Blocking starts false and all four lists start empty.
        /// </summary>
        public UrlBlocker(AppWatcher watcherInstance = null, BrowserStateManager stateManagerInstance = null)
        {
            Log.WriteFormatted("UrlBlocker", "Constructor Called.");
            Whitelist = new List<string>();
            Blacklist = new List<string>();
            WhiteRexlist = new List<Regex>();
            BlackRexlist = new List<Regex>();
            Blocking = false;

            GetIsHighDpi();

            GetIsDPIAware();

            if (stateManagerInstance != null)
            {
                stateManager = stateManagerInstance;
            }
            else
            {
                stateManager = new BrowserStateManager();
            }

            if (watcherInstance == null)
            {
                watcherInstance = AppWatcher.Instance;
            }

            this.appWatcher = watcherInstance;
            appWatcher.AppVisible += new AppVisibleEventHandler(appWatcher_AppVisible);
        }

        private void GetIsHighDpi()
        {
            try
            {
                var dc = Win32.CreateDC("display", 0, 0, 0);
                // The value read is logged as the dpi and counts as high only above 120, so 120 is
                // not high but 144 is.
                var dpi = Win32.GetDeviceCaps(dc, 88);
                Win32.DeleteDC(dc);

                Log.WriteFormatted("UrlBlocker", string.Format("Our current dpi is: {0:###.##}", dpi));
                Win32.DeleteDC(dc);

                if (dpi > 120)
                    _isHighDpi = true;
                else
                    _isHighDpi = false;
            }
            catch (Exception ex)
            {
                // A failure leaves _isHighDpi at its default false.
                Log.WriteFormatted("UrlBlocker", "Failed to determine if high dpi");
                Log.WriteException(ex);
            }
        }

        private void GetIsDPIAware()
        {
            _isDpiAware = false;
            try
            {
                System.Version osVersion = Environment.OSVersion.Version;
                Log.WriteFormatted("UrlBlocker", string.Format("Version: {0}", osVersion.ToString()));
                // Major and minor are tested separately: 6.2 and 6.3 take the first branch and 6.1
                // takes the second.
                if (osVersion.Major >= 6 && osVersion.Minor >= 2)
                {
                    Process_DPI_Awareness dpiAwareness;
                    int result = SafeNativeMethods.GetProcessDpiAwareness(System.Diagnostics.Process.GetCurrentProcess().Handle, out dpiAwareness);
                    // A non-zero result leaves _isDpiAware false; only a zero result with any
                    // awareness other than Process_DPI_Unaware sets it true.
                    if (result == 0)
                        if (dpiAwareness != Process_DPI_Awareness.Process_DPI_Unaware)
                            _isDpiAware = true;
                        else
                            _isDpiAware = false;
                }
                else
                {
                    _isDpiAware = SafeNativeMethods.IsProcessDPIAware();
                }

                Log.WriteFormatted("UrlBlocker", string.Format("Reported Dpi Aware: {0}", _isDpiAware));
            }
            catch (Exception ex)
            {
                Log.WriteFormatted("UrlBlocker", "Failed to determine dpi-awareness");
                Log.WriteException(ex);
            }
        }

        /// <summary>
        /// Counts as typing when the base element is missing, or when IsTyping reports typing given
        /// the omnibar text stored last time. That stored text is null for a browser with no stored
        /// state.
        /// </summary>
        private bool CurrentlyActive(Browser browser)
        {
            Log.WriteFormatted("UrlBlocker", "Checking Browser Active");
            var state = stateManager.Get(browser.BrowserId);
            var lastText = state == null ? null : state.LastText;

            /*We are typing here if either the omnibar is focused, or the document is not present*/
            return !browser.BaseElementAvailable || (browser.BaseElementAvailable && browser.IsTyping(lastText));
        }

        private bool CheckForFullScreen(Browser browser, BrowserState browserState)
        {
            var shouldContinue = true;
            // A fullscreen browser is taken out of fullscreen and this event stops there. The
            // state is stored with its State unchanged, so the next event resumes from it.
            if (browser.IsFullscreen)
            {
                Log.WriteFormatted("UrlBlocker", "Browser reporting in fullscreen, exiting fullscreen.");
                browser.ExitFullscreen();
                stateManager.AddOrUpdate(browserState);
                shouldContinue = false;
            }

            return shouldContinue;
        }

        private bool CheckForFocusWait(Browser browser, BrowserState browserState)
        {
            var shouldContinue = true;
            // Only a missing document can mean typing; with a document present this check always
            // lets the caller continue.
            if (!browser.DocumentAvailable)
            {
                Log.WriteFormatted("UrlBlocker", "Document is not available");
                //When the document is not available there is either no loaded page, or the omnibar is focused
                if (CurrentlyActive(browser))
                {
                    Log.WriteFormatted("UrlBlocker", string.Format("{0} browser reported user typing in edit bar", browser.BrowserType));
                    string omnibarText = String.Empty;
                    // A failed read leaves omnibarText empty, so a new state can still be stored.
                    try
                    {
                        omnibarText = browser.OmnibarText;
                    }
                    catch
                    {
                        //if this fails there is a good chance the browser was closed.
                    }

                    // A NEW browser gets a fresh AE_FOCUS_WAIT record stamped now. An existing
                    // record keeps its State and LastTypingCheckUtc and only has LastText
                    // refreshed, so the focus wait is timed from when a NEW browser first entered
                    // it.
                    if (browserState.State == BlockingState.NEW)
                    {
                        browserState = new BrowserState()
                        {
                            BrowserId = browser.BrowserId,
                            State = BlockingState.AE_FOCUS_WAIT,
                            LastTypingCheckUtc = _time.UtcNow,
                            LastText = omnibarText,
                            BrowserType = browser.BrowserType
                        };
                    }
                    else
                    {
                        Log.WriteFormatted("UrlBlocker", string.Format("{0} browser reported user typing in edit bar", browser.BrowserType));
                        browserState.LastText = browser.OmnibarText;
                        stateManager.AddOrUpdate(browserState);
                    }

                    Log.WriteFormatted("UrlBlocker", "Setting AE_FOCUS_WAIT state");
                    // Returning false makes the caller stop this event; the next event resumes
                    // from the stored state.
                    stateManager.AddOrUpdate(browserState);
                    shouldContinue = false;
                }
            }

            return shouldContinue;
        }

        private bool CheckForModal(Browser browser, BrowserState browserState)
        {
            Log.WriteFormatted("UrlBlocker", "Checking for modal");
            var shouldContinue = true;
            // A modal window always ends this event's step. It is closed only while some browser
            // of the same type is in TITLE_WAIT; otherwise it is left open and the next event
            // checks again.
            if (browser.IsModal)
            {
                shouldContinue = false;
                if (ShouldCloseModal(browser))
                {
                    Log.WriteFormatted("UrlBlocker", "Browser is blocked by modal Window, closing modal.");
                    browser.CloseModal();
                }
                else
                {
                    Log.WriteFormatted("UrlBlocker", "Browser is blocked by modal Window, not in TITLE_WAIT not closing modal");
                }
            }
            return shouldContinue;
        }

        /// <summary>
        /// There are three outcomes. A browser already on the block page, or one whose url is
        /// allowed, has its state removed, so the next event starts from NEW. Any other browser is
        /// redirected by BlockUrl.
        /// </summary>
        private void CheckForBlock(Browser browser, BrowserState browserState)
        {
            var url = browser.Url;
            var title = browser.GetTitle;
            Log.WriteFormatted("UrlBlocker", "Getting Url to determine blocked state");
            if (IsBlocked(browser))
            {
                stateManager.Remove(browser.BrowserId);
                Log.WriteFormatted("UrlBlocker", "Url has been blocked based on document");
            }
            else
            {
                if (ShouldBlockWrapper(browser))
                {
                    BlockUrl(browser, url, browserState);
                }
                else
                {
                    stateManager.Remove(browser.BrowserId);
                }
            }
        }

        private void appWatcher_AppVisible(AppWindow app)
        {
            // Non-browser windows cast to null and fall through untouched; a browser is disposed
            // when this handler returns.
            using (var browser = app as Browser)
            {
                BrowserState browserState = null;
                bool shouldContinue = true;
                if (browser != null)
                {
                    Log.WriteFormatted("UrlBlocker", string.Format("Starting run through state machine for hwnd:{0}", browser.BrowserId));
                    browserState = stateManager.Get(browser.BrowserId);
                    // A browser with no stored state starts as NEW; this record is stored only if
                    // a later step calls AddOrUpdate.
                    if (browserState == null)
                    {
                        Log.WriteFormatted("UrlBlocker", "No previous browserState found, creating new...");
                        browserState = new BrowserState()
                        {
                            BrowserId = browser.BrowserId,
                            State = BlockingState.NEW,
                            BrowserType = browser.BrowserType
                        };
                    }

                    try
                    {
                        // Dispatch is on the state left by the previous event. IS_FULLSCREEN,
                        // TITLE_WAIT and AE_FOCUS_WAIT have their own branches, and NEW or any
                        // other value takes the full check sequence at the end.
                        if (browserState.State == BlockingState.IS_FULLSCREEN)
                        {
                            Log.WriteFormatted("UrlBlocker", "Handling previous IS_FULLSCREEN");
                            shouldContinue = CheckForFullScreen(browser, browserState);

                            if (shouldContinue)
                            {
                                //wasn't fullscreen, check for modal
                                Log.WriteFormatted("UrlBlocker", "Browser no longer reporting fullscreen.");
                                CheckForModal(browser, browserState);
                            }

                            if (shouldContinue)
                            {
                                Log.WriteFormatted("UrlBlocker", "No modal window found");
                                shouldContinue = CheckForFocusWait(browser, browserState);
                            }

                            if (shouldContinue)
                            {
                                //no modal
                                CheckForBlock(browser, browserState);
                            }
                        }
                        else if (browserState.State == BlockingState.TITLE_WAIT)
                        {
                            Log.WriteFormatted("UrlBlocker", "Handling previous TITLE_WAIT");
                            shouldContinue = CheckForFocusWait(browser, browserState);

                            if (shouldContinue)
                            {
                                // Inside the 1750 ms window the state is stored again unchanged;
                                // after it the block is retried. For a TitleCheckUtc of t, an
                                // event at t+1000 ms keeps waiting and one at t+2000 ms calls
                                // CheckForBlock.
                                if (IsBlocked(browser))
                                {
                                    Log.WriteFormatted("UrlBlocker", "Successfully blocked url after previous TITLE_WAIT.");
                                    stateManager.Remove(browser.BrowserId);
                                }
                                else if (_time.UtcNow < browserState.TitleCheckUtc.AddMilliseconds(isTypingTimeout))
                                {
                                    //TitleState hasn't expired
                                    Log.WriteFormatted("UrlBlocker", "Title timeout not expired, will remain in TITLE_WAIT.");
                                    stateManager.AddOrUpdate(browserState);
                                }
                                else
                                {
                                    //Title timer expired
                                    Log.WriteFormatted("UrlBlocker", "Title timeout, trying again");
                                    CheckForBlock(browser, browserState);
                                }
                            }
                        }
                        else if (browserState.State == BlockingState.AE_FOCUS_WAIT)
                        {
                            Log.WriteFormatted("UrlBlocker", "Handling previous AE_FOCUS_WAIT state");
                            shouldContinue = CheckForFocusWait(browser, browserState);

                            // Once typing has stopped, events within 1750 ms of LastTypingCheckUtc
                            // only store the state again. The first event after that goes on to
                            // CheckForBlock.
                            if (shouldContinue)
                            {
                                //no typing
                                if (_time.UtcNow < browserState.LastTypingCheckUtc.AddMilliseconds(isTypingTimeout))
                                {
                                    Log.WriteFormatted("URlBlocker", "Updating BrowserState LastTypingCheckUtc");
                                    stateManager.AddOrUpdate(browserState);//update the last typing check
                                    shouldContinue = false;
                                }
                            }

                            if (shouldContinue)
                            {
                                //focus wait timer has expired
                                Log.WriteFormatted("UrlBlocker", "Attempting to block on AE_Focus_Wait");
                                CheckForBlock(browser, browserState);
                            }
                        }
                        else
                        {
                            // NEW and any unlisted state run the fullscreen, modal, focus-wait and
                            // block checks in that order, each later check only when the earlier
                            // ones let the event continue.
                            Log.WriteFormatted("UrlBlocker", "Handling no previous state");
                            //we only get here iff we are NEW or not in TITLE_WAIT
                            shouldContinue = CheckForFullScreen(browser, browserState);

                            if (shouldContinue)
                            {
                                //wasn't fullscreen, check for modal
                                Log.WriteFormatted("UrlBlocker", "Browser not full screen");
                                shouldContinue = CheckForModal(browser, browserState);
                            }

                            if (shouldContinue)
                            {
                                Log.WriteFormatted("UrlBlocker", "No modal window found");
                                shouldContinue = CheckForFocusWait(browser, browserState);
                            }

                            if (shouldContinue)
                            {
                                //no modal
                                CheckForBlock(browser, browserState);
                            }
                        }
                    }
                    catch (System.Windows.Automation.ElementNotEnabledException ex)
                    {
                        // Only this automation exception is caught here. Any other, such as the
                        // ArgumentNullException thrown by ShouldBlockByTitle, leaves the handler.
                        Log.WriteFormatted("UrlBlocker", "Captured 'Not Enabled Exception' in state machine");
                        Log.WriteException(ex);
                    }
                }
            }
            Log.WriteFormatted("UrlBlocker", "Exiting state machine");
        }

        private bool ShouldCloseModal(Browser browser)
        {
            Log.WriteFormatted("UrlBlocker", "ShouldCloseModal Called");
            // Looks at every stored browser of the same type, not just this one.
            return this.stateManager.BrowserInTitleWait(browser.BrowserType);
        }

        private void CloseModal(Browser browser)
        {
            Log.WriteFormatted("UrlBlocker", "CloseModal called");
            browser.CloseModal();
            Log.WriteFormatted("UrlBlocker", "CloseModal returning");
        }

        /// <summary>
        /// Redirects the browser and checks straight away. If the block page already shows, the
        /// state is dropped; otherwise it goes to TITLE_WAIT stamped now, with the original url
        /// kept, so the TITLE_WAIT branch rechecks it on later events.
        /// </summary>
        private void BlockUrl(Browser browser, string url, BrowserState previousState = null)
        {
            // A null previousState is replaced by a NEW record for this browser, so there is
            // always something to store.
            if (previousState == null)
            {
                previousState = new BrowserState()
                {
                    BrowserId = browser.BrowserId,
                    State = BlockingState.NEW,
                    BrowserType = browser.BrowserType
                };
            }

            Log.WriteFormatted("UrlBlocker", string.Format("Blocking url: {0}", url));

            browser.SetUrl(blockerUrl);

            if (IsBlocked(browser))
            {
                Log.WriteFormatted("UrlBlocker", string.Format("Successfully blocked url: {0}", url));
                stateManager.Remove(browser.BrowserId);
            }
            else
            {
                Log.WriteFormatted("UrlBlocker", "Could not block, setting TITLE_WAIT");
                previousState.State = BlockingState.TITLE_WAIT;
                previousState.TitleCheckUtc = _time.UtcNow;
                previousState.Url = url;
                stateManager.AddOrUpdate(previousState);
            }
        }

        protected virtual bool ShouldBlockWrapper(Browser browser)
        {
            var url = browser.Url;
            // With a document, the url is judged against the lists directly. Without one,
            // ShouldBlockByTitle first uses the title to tell a new tab, or a page already showing
            // the block or an error, from a page that still needs checking.
            if (browser.DocumentAvailable)
            {
                return ShouldBlock(url);
            }
            else
            {
                /*when the document is not available, try to guess based on the title what should be done*/
                return ShouldBlockByTitle(browser);
            }
        }

        protected virtual bool ShouldBlockByTitle(Browser browser)
        {
            var url = browser.Url;
            var title = browser.GetTitle;

            Log.WriteFormatted("UrlBlocker(DEBUG)", string.Format("shouldblockbytitle => url: {0}, title: {1}", url, title));
            if (url == null)
            {
                throw new ArgumentNullException("Can not block by title, url was null");
            }
            if (title == null)
            {
                throw new ArgumentNullException("Can not block by title, title was null");
            }

            // Order matters here. A new tab, or a title already showing the block domain or a
            // browser error page, means no block. Only after that does a url containing the block
            // domain force a redirect, and any other url goes to the lists.
            if (Regex.Match(title.ToLowerInvariant(), rNewTab).Success)
            {
                Log.WriteFormatted("UrlBlocker", "Title: New Tab");
                return false;
            }

            if (Regex.Match(title, rExp).Success ||
                Regex.Match(title, rExpOld).Success ||
                Regex.Match(title, rExpFF).Success ||
                title.ToLowerInvariant().Contains("blocked.example"))
            {
                Log.WriteFormatted("UrlBlocker", "Title shows already blocked");
                return false;
            }

            Log.WriteFormatted("UrlBlocker", "Title not showing blocked or new tab");
            //if the url shows blocked, but title doesn't we should block
            if (url.ToLowerInvariant().Contains(this.blockerUrlDomain))
            {
                Log.WriteFormatted("UrlBlocker", "Url shows blocked but title does not agree, return true");
                return true;
            }

            Log.WriteFormatted("UrlBlocer", "url is not blocked and title does not show blocked so we need to check the actual url");

            return ShouldBlock(url);
        }

        private bool ShouldBlock(string url)
        {
            Log.WriteFormatted("UrlBlocker", string.Format("Check ShouldBlock url: {0}", url));
            // After Allow, Blocking is true, so a url matching a whitelist pattern is not blocked
            // and any other url is. After Block, Blocking is false, so only a blacklist match
            // blocks. An empty or null url is never blocked, and after Clear no url is.
            var block = true;
            if (!Blocking)
            {
                block = false;
            }

            if (string.IsNullOrEmpty(url))
            {
                Log.WriteFormatted("UrlBlocker", "Url: <empty>");
                block = false;
            }
            else
            {
                //we block unless a whitelist rule allows the url
                foreach (var rex in WhiteRexlist)
                {
                    if (rex.IsMatch(url))
                    {
                        block = false;
                        break;
                    }
                }

                //even if we pass the whitelist we always bock if blacklisted.
                foreach (var rex in BlackRexlist)
                {
                    // A blacklist match overrides a whitelist match found above.
                    if (rex.IsMatch(url))
                    {
                        block = true;
                        break;
                    }
                }
            }

            Log.WriteFormatted("UrlBlocker", string.Format("Should Block: {0}", block));
            return block;
        }

        /**
         * Used for unit tests only.
         */
        public static void _SetInstanceForUnitTests(UrlBlocker blocker)
        {
            m_instance = blocker;
        }

        /// <summary>
        /// StartWatching is called only while no token is held, so repeated Block or Allow calls
        /// keep a single watch running.
        /// </summary>
        private void activate()
        {
            if (stopToken == null)
                stopToken = appWatcher.StartWatching();
            Blocking = true;
        }

        /// <summary>
        /// Replaces any allow patterns with these urls as block patterns. The list is stored as
        /// given and converted to one regex per entry.
        /// </summary>
        public void Block(List<string> urls)
        {
            activate();
            // A block list lets every other url through: only a blacklist match blocks.
            Blocking = false;
            Whitelist.Clear();
            WhiteRexlist.Clear();
            Blacklist = urls;
            BlackRexlist = _converter.Convert(urls);
        }

        /// <summary>
        /// Replaces any block patterns with these urls as allow patterns. Blocking stays true from
        /// activate, so every non-empty url matching none of them is blocked, and an empty list
        /// blocks every non-empty url.
        /// </summary>
        public void Allow(List<string> urls)
        {
            activate();
            Blacklist.Clear();
            BlackRexlist.Clear();
            Whitelist = urls;
            WhiteRexlist = _converter.Convert(urls);
        }

        /// <summary>
        /// Hands the watch token back with Done and nulls it, so a later Block or Allow starts
        /// watching again. With Blocking false and no patterns, ShouldBlock then allows every url.
        /// </summary>
        public void Clear()
        {
            Log.WriteFormatted("UrlBlocker", "clear lists and stop blocking");
            if (stopToken != null)
            {
                stopToken.Done();
                stopToken = null;
            }
            Whitelist.Clear();
            Blacklist.Clear();
            WhiteRexlist.Clear();
            BlackRexlist.Clear();
            Blocking = false;
        }

        /// <summary>
        /// A loaded document counts as blocked when its url and the block domain compare equivalent
        /// under UrlComparer; without a document, the title decides.
        /// </summary>
        public bool IsBlocked(Browser browser)
        {
            var url = browser.Url;
            var title = browser.GetTitle;
            if (browser.DocumentAvailable)
            {
                // Check if URL is blocked. 
                if (string.IsNullOrEmpty(url))
                    return false;
                else if (_comparer.isEquivalent(url, this.blockerUrlDomain))
                    return true;
                else
                    return false;
            }
            else
            {
                return EstimateBlockedFromTitle(browser);
            }
        }

        private bool EstimateBlockedFromTitle(Browser browser)
        {
            // Counts as blocked when the title contains the block domain or matches one of the
            // error-page patterns; those patterns are matched case-sensitively.
            var title = browser.GetTitle;
            // no document available
            // need to check title to estimate blocked
            if ((!string.IsNullOrEmpty(title) && title.ToLowerInvariant().Contains("blocked.example")) ||
                Regex.Match(title, this.rExp).Success ||
                Regex.Match(title, this.rExpOld).Success ||
                Regex.Match(title, this.rExpFF).Success)
            {
                //Title reports blocked
                return true;
            }
            Log.WriteFormatted("UrlBlocker", "Url shows blocked but title was not what we expect, should block.");
            return false;
        }

        public List<string> Whitelist { get; set; }
        public List<string> Blacklist { get; set; }
        public List<Regex> WhiteRexlist { get; set; }
        public List<Regex> BlackRexlist { get; set; }
        public bool Blocking { get; set; }
    }

    public class UrlComparer
    {
        /// <summary>
        /// Both strings are parsed with the same pattern. Group 4 holds the last labels of the host
        /// with a two- or three-character ending, such as news.com or news.co.uk, and group 3 holds
        /// the last subdomain label before them with its dot. Either string failing to parse gives
        /// false.
        /// </summary>
        public bool isEquivalent(string browser_url, string blocking_url)
        {
            var rUri =
                @"^((http[s]?|ftp):\/\/)?\/?([^\/\.]+\.)*?([^\/\.]+\.[^:\/\s\.]{2,3}(\.[^:\/\s\.]{2,3})?)(:\d+)?($|\/)([^#?\s]+)?(.*?)?(#[\w\-]+)?$";

            var mResult1 = Regex.Match(browser_url, rUri);
            var mResult2 = Regex.Match(blocking_url, rUri);

            if (mResult1.Success)
            {
                //check that the second one works as well
                if (mResult2.Success)
                {
                    var resultMatch1 = Regex.Matches(browser_url, rUri);
                    var resultMatch2 = Regex.Matches(blocking_url, rUri);

                    if (resultMatch1[0].Groups[0] == resultMatch2[0].Groups[0])
                    {
                        //the urls are equivalent
                        return true;
                    }

                    if (resultMatch1[0].Groups[4].ToString().ToLowerInvariant() != resultMatch2[0].Groups[4].ToString().ToLowerInvariant())
                    {
                        return false;
                    }

                    if (!string.IsNullOrEmpty(resultMatch2[0].Groups[3].ToString())
                        && resultMatch1[0].Groups[3].ToString().ToLowerInvariant() != resultMatch2[0].Groups[3].ToString().ToLowerInvariant())
                    {
                        return false;
                    }
                }
                else
                {
                    Log.WriteFormatted("UrlBlocker", string.Format("Plan url is invalid: {0}", blocking_url));
                    return false;
                }
            }
            else
            {
                Log.WriteFormatted("UrlBlocker", string.Format("Browser url is invalid: {0}", browser_url));
                return false;
            }
            return true;
        }
    }

    public class WildcardRegexConverter
    {
        /// <summary>
        /// Throws for a null list. Otherwise each wildcard entry becomes one Regex built without
        /// options, so url matching is case-sensitive.
        /// </summary>
        public virtual List<Regex> Convert(List<string> items)
        {
            if (items == null)
            {
                throw new ArgumentNullException("items");
            }
            return items.Select(i => new Regex(convertToRegex(i))).ToList();
        }

        private string convertToRegex(string wildcardUrl)
        {
            // Each match is one of three things: a run of * optionally continued by .* pieces, a
            // single dot, or a run of letters, digits, hyphens and underscores. Characters
            // matching none of these, such as / or :, are not replaced and stay in the pattern
            // unchanged.
            var protocolRegex =
                @"(\*(?:\.\*)*)" +
                @"|" +
                @"(\.)" +
                @"|" +
                @"([a-zA-Z0-9\-_]+)";

            string firstGroup = @"[a-zA-Z0-9\-\._]+";
            string secondGroup = @"(\.)";

            var wildcardReplace = new Regex(protocolRegex, RegexOptions.IgnoreCase);

            string replaced = wildcardReplace.Replace(wildcardUrl, (m) =>
            {
                if (m.Groups[1].Success)
                {
                    return firstGroup;
                }
                else if (m.Groups[2].Success)
                {
                    return secondGroup;
                }
                else if (m.Groups[3].Success)
                {
                    return m.Groups[3].Value;
                }
                else
                {
                    return string.Empty;
                }
            });

            return @"^(http(s)?://)?" + replaced;
        }
    }
}
