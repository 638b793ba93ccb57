using System.Windows.Media.Media3D;

namespace HIT.Graphics3D
{
    /// <summary>
    /// Enumerator of the different sides
    /// of a box.
    /// </summary>
    internal enum EBoxSide
    {
        /// <summary>
        /// Each side is a separate bit so sides can be combined with bitwise OR; All equals 63.
        /// </summary>
        None = 0,
        Left = 1,
        Right = 2,
        Front = 4,
        Rear = 8,
        Top = 16,
        Bottom = 32,
        Back = Rear,
        All = (Top | Bottom | Left | Right | Front | Rear)
    }
}
