using HIT.Contract;
using System.Collections.Generic;

namespace HIT.Options
{
    /// <summary>
    /// Makes the options from the entries of the Options config section.
    /// </summary>
    public class OptionFactory
    {
        /// <summary>
        /// The option of the entry <paramref name="name"/> with its value and default; an option the
        /// section does not list (or lists under another type) starts empty.
        /// </summary>
        public Option<T> create<T>(Dictionary<string, IOptionReference> options, string name)
        {
            var option = new Option<T>();
            if (options != null && options.TryGetValue(name, out var entry) && entry is OptionReference<T> reference)
            {
                option.Value = reference.Value;
                option.DefaultValue = reference.DefaultValue;
            }
            return option;
        }
    }
}
