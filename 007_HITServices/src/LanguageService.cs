/*
 * Holds the application's current culture. Setting it switches the calling thread's culture and UI
 * culture, stores the culture name as a setting and raises CultureChanged. ApplyResources
 * reapplies localized resources to a control tree while keeping each control's position and size.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Threading;
using System.Windows.Forms;
using SellaVia;
using SellaVia.Common;
using HIT.Contract;

namespace HIT.Services
{
    internal class LanguageService : ILanguageService, IService
    {
        private System.Globalization.CultureInfo culture;

        public LanguageService()
        {
        }

        public System.Globalization.CultureInfo Culture
        {
            get { return culture; }
            set
            {
                // Assigning the same culture again does nothing: no thread change, no saving and
                // no event. A null value fails, because thread cultures reject null.
                if (culture != value)
                {
                    culture = value;
                    // Only the calling thread is switched; other threads keep their cultures.
                    Thread.CurrentThread.CurrentCulture = value;
                    Thread.CurrentThread.CurrentUICulture = value;

                    // Save Language
                    Setting.SetValue("Culture", "CurrentCulture", culture.ToString());

                    //Publish change
                    fireCultureChanged();
                }
            }
        }

        public string Name
        {
            get { return GetType().FullName; }
        }

        /// <summary>
        ///     Some Region-Spec Classes like DateTimePicker do hte transformation messy...
        /// </summary>
        /// <param name="parent"></param>
        /// <param name="culture"></param>
        public void ApplyResources(ComponentResourceManager resManager, Control parent,
                                  System.Globalization.CultureInfo culture, bool recursive = true)
        {
            // Size and location are saved first and restored after the resources are applied, so
            // localized values cannot move or resize the control.
            var size = new Size(parent.Size.Width, parent.Size.Height);
            var location = new Point(parent.Location.X, parent.Location.Y);
            parent.SuspendLayout();
            resManager.ApplyResources(parent, parent.Name, culture);
            parent.Location = location;
            parent.Size = size;
            // Passing false resumes layout without forcing an immediate layout pass.
            parent.ResumeLayout(false);

            if (recursive)
            {
                //iterate through
                foreach (Control c in parent.Controls)
                {
                    // Children are visited with the default recursive value, so the whole subtree
                    // is localized, with each control's Name serving as its resource key.
                    ApplyResources(resManager, c, culture);
                }
            }
        }

        public event EventHandler CultureChanged;

        protected void fireCultureChanged()
        {
            // Checked so that raising the event with no subscribers does nothing.
            if (CultureChanged != null)
            {
                CultureChanged(this, EventArgs.Empty);
            }
        }
    }
}
