/*
 * Text-search criterion that holds a regular-expression pattern, an enabled flag and a header, and
 * reports changes through ConditionChanged. Pattern edits are debounced with a 250 ms dispatcher
 * timer, so typing raises one ConditionChanged after a pause instead of one per keystroke.
 * Toggling IsEnabled raises the event at once and cancels any pending tick. IsFilterValid records
 * whether the pattern parses, and it is refreshed only while the condition is enabled.
 */
using System;
using System.ComponentModel;
using System.Text.RegularExpressions;
using System.Windows.Threading;
using FentaVan.WPF.Controls;
using HIT.PlugIn;

namespace HIT.GraphicDataBase.PlugIn.DXFElementGraphic.Filters
{
    public class FilterRegExCondition : AbstractViewModel
    {
        private static readonly PropertyChangedEventArgs
            m_headerArgs = LambdaHelper.CreatePropertyChangedArgs((FilterRegExCondition o) => o.Header);

        private static readonly PropertyChangedEventArgs
            m_isEnabledArgs = LambdaHelper.CreatePropertyChangedArgs((FilterRegExCondition o) => o.IsEnabled);

        private static readonly PropertyChangedEventArgs
            m_regExArgs = LambdaHelper.CreatePropertyChangedArgs((FilterRegExCondition o) => o.RegExPattern);

        private string m_header = PluginResource.TextSearch;

        private bool m_isEnabled;

        private string m_regExPattern = string.Empty;

        /// <summary>文字過濾條件延遲計時器</summary>
        private DispatcherTimer searchEventDelayTimer;
        public event EventHandler ConditionChanged;

        public FilterRegExCondition()
        {
            searchEventDelayTimer = new DispatcherTimer();
            // Each pattern change restarts the timer. For example, typing "a", "ab" and "abc" less
            // than 250 ms apart yields one tick, 250 ms after the last edit.
            searchEventDelayTimer.Interval = new TimeSpan(0, 0, 0, 0, 250);
            searchEventDelayTimer.Tick += OnSearchEventDelayTimerTick;
        }


        /// <summary>Gets or sets a value indicating whether this is enabled.</summary>
        public bool IsEnabled
        {
            get { return m_isEnabled; }
            set
            {
                if (value != m_isEnabled)
                {
                    m_isEnabled = value;
                    // Validity is recomputed on enable because pattern edits made while disabled
                    // skip the check and leave IsFilterValid stale.
                    if (m_isEnabled)
                    {
                        IsFilterValid = IsValidRegex(m_regExPattern);
                    }
                    firePropertyChangedEvent(m_isEnabledArgs);
                    // 先取消暫停計時器
                    searchEventDelayTimer.Stop();

                    // The timer was just stopped, so this immediate event replaces any pending
                    // debounced one.
                    fireConditionChanged();
                }
            }
        }

        /// <summary>Gets or sets the header.</summary>
        public string Header
        {
            get { return m_header; }
            set
            {
                if (value != m_header)
                {
                    m_header = value;
                    firePropertyChangedEvent(m_headerArgs);
                }
            }
        }

        /// <summary>Gets or sets the regular expression.</summary>
        public string RegExPattern
        {
            get { return m_regExPattern; }
            set
            {
                if (!ReferenceEquals(m_regExPattern, value))
                {
                    m_regExPattern = value;
                    if (m_isEnabled)
                    {
                        IsFilterValid = IsValidRegex(m_regExPattern);
                    }
                    firePropertyChangedEvent(m_regExArgs);
                    // 先取消暫停計時器
                    searchEventDelayTimer.Stop();
                    // While disabled, pattern edits raise no ConditionChanged; the next enable
                    // fires it at once.
                    if(m_isEnabled) // 重啟計時器
                        searchEventDelayTimer.Start(); 

                   
                }
            }
        }

        /// <summary>
        /// This has no change notification of its own. It is updated before the IsEnabled or
        /// RegExPattern notification, so those listeners read the current value.
        /// </summary>
        public bool IsFilterValid { get; private set; }

        /// <summary>搜尋事件延遲計時器滴答事件</summary>
        private void OnSearchEventDelayTimerTick(object o, EventArgs e)
        {
            // 關閉暫停計時器
            searchEventDelayTimer.Stop();
            // The timer was stopped first, so this runs once per pause rather than on every
            // interval.
            fireConditionChanged();
        }

        protected void fireConditionChanged()
        {
            var h = ConditionChanged;
            if (h != null) h(this, EventArgs.Empty);
        }


        /// <summary>判斷文字過濾器是否是有效</summary>
        /// <param name="pattern">過濾器字串</param>
        /// <returns>如果有效回傳true,否則false.</returns>
        private static bool IsValidRegex(string pattern)
        {
            try
            {
                // Matching an empty input forces the pattern to be parsed. A malformed pattern
                // throws ArgumentException, and a null pattern throws ArgumentNullException, a
                // subclass of it, so both count as invalid.
                Regex.Match("", pattern);
            }
            catch (ArgumentException)
            {
                return false;
            }
            return true;
        }
    }
}
