using System.Windows;

namespace HIT.Graphics3D
{
    /// <summary>
    /// Registers the dependency properties of the 3D classes: the type comes from T, the owner
    /// from TOwner, and the default value and change callback go into the metadata.
    /// </summary>
    internal static class AHITObject
    {
        public static DependencyProperty Register<T, TOwner>(string name, T defaultValue, PropertyChangedCallback changed)
        {
            return DependencyProperty.Register(name, typeof(T), typeof(TOwner), new PropertyMetadata(defaultValue, changed));
        }

        public static DependencyPropertyKey RegisterReadOnly<T, TOwner>(string name, T defaultValue, PropertyChangedCallback changed)
        {
            return DependencyProperty.RegisterReadOnly(name, typeof(T), typeof(TOwner), new PropertyMetadata(defaultValue, changed));
        }
    }
}
