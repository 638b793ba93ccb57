/*
 * Holds the printing font options read from the "Printing" group of the options. The base class
 * does the group handling, and Clone copies the group through the base class's CloneOptions.
 */
using HIT.Contract;
using System.Collections.Generic;

namespace HIT.Options
{
    /// <summary>
    /// The font of the printed graphics, from the config entries "Printing.FontFamily" and
    /// "Printing.FontSize".
    /// </summary>
    public class OptionsPrinting : OptionGroup, IOptionsPrinting
    {
        public OptionsPrinting(OptionFactory factory, Dictionary<string, IOptionReference> options)
            : base(factory, options, "Printing")
        {
        }

        public Option<string> FontFamily { get; private set; }

        public Option<float> FontSize { get; private set; }

        /// <summary>
        /// These explicit members give callers of IOptionsPrinting the same Option objects, typed
        /// as IOption.
        /// </summary>
        IOption<string> IOptionsPrinting.FontFamily => FontFamily;

        IOption<float> IOptionsPrinting.FontSize => FontSize;

        public OptionsPrinting Clone()
        {
            return CloneOptions<OptionsPrinting>();
        }
    }
}
