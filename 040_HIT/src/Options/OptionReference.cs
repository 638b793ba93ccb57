using HIT.Contract;

namespace HIT.Options
{
    /// <summary>
    /// One entry of the Options config section: its name, the value it starts with (the stored
    /// setting, else the configured default) and the configured default.
    /// </summary>
    internal class OptionReference<T> : IOptionReference
    {
        public OptionReference(string name)
        {
            Name = name;
        }

        public OptionReference(string name, T value, T defaultValue)
            : this(name)
        {
            Value = value;
            DefaultValue = defaultValue;
        }

        public string Name { get; }

        public T Value { get; }

        public T DefaultValue { get; }
    }
}
