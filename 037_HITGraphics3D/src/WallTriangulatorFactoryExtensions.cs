/*
 * Adds a box triangulator to a list only when size, centre and closed sides are all given, so
 * callers can pass optional values without checking them first.
 */
using System.Collections.Generic;
using System.Windows.Media.Media3D;
using SellaVia.Measurement;
using FentaVan;
using FentaVan.Extensions;

namespace HIT.Graphics3D
{
    static class WallTriangulatorFactoryExtensions
    {
        #region Methods

        public static void Add(this List<BoxTriangulator> triangulators, Vector3D? size, Point3D? center, EBoxSide? boxSide, EBoxSide? edgeSide = null)
        {
            triangulators.ThrowIfNull(nameof(triangulators));

            if (size.HasValue && center.HasValue && boxSide.HasValue)
            {
                BoxTriangulator boxTriangulator = new BoxTriangulator(center.Value, size.Value);
                boxTriangulator.ClosedSides = boxSide.Value;

                // EdgeSides is assigned only when supplied; otherwise the triangulator keeps
                // whatever value it was constructed with.
                if (edgeSide.HasValue)
                {
                    boxTriangulator.EdgeSides = edgeSide.Value;
                }

                triangulators.Add(boxTriangulator);
            }
        }

        #endregion
    }
}
