/*
 * Pairs a resistance assignment with a section and derives a display name for the result from the
 * assignment's properties.
 */
using System.Diagnostics;
using HIT.Contract;
using HIT.Data.Models.Resistance.SC;

namespace HIT.Data
{
    [DebuggerDisplay("{ElementName}")]
    internal sealed class HitScResistance : IHitScResistance
    {
        public string ElementName { get; set; }
        public string Concrete { get; set; }
        public IHitScResistanceSection Section { get; set; }
    }

    internal sealed class HitScResistanceFactory
    {
        private ScResistanceSectionInterpolationFactory Interpolation { get; } =
            new ScResistanceSectionInterpolationFactory();

        /// <summary>
        /// Uses the assignment's own SectionA, whereas the other overload takes any section the
        /// caller supplies.
        /// </summary>
        public HitScResistance CreateFromAssignment_SectionA(ResistanceAssignment assignment)
        {
            return new HitScResistance
            {
                ElementName = GetElementName(assignment),
                Concrete = assignment.Concrete,
                Section = assignment.SectionA
            };
        }

        public HitScResistance CreateFromAssignment(ResistanceAssignment assignment, IHitScResistanceSection section)
        {
            return new HitScResistance
            {
                ElementName = GetElementName(assignment),
                Concrete = assignment.Concrete,
                Section = section
            };
        }

        private string GetElementName(ResistanceAssignment assignment)
        {
            // Adds 67 when MountingThread is 16 and 72 otherwise, then divides by 10; for example,
            // Height 200 with thread 16 gives 267 before the division.
            var height = assignment.Height + (assignment.Properties.MountingThread == 16 ? 67 : 72);
            height /= 10;

            var mainType = string.Empty;

            // Main type SZV gets no tension bar and thread segment. Other types get, for example,
            // "-4M16" for 4 tension bars and thread 16, or "M08" for thread 8.
            if (assignment.Properties.MainType != "SZV")
            {
                mainType = $"-{assignment.Properties.Tensionbars}M{assignment.Properties.MountingThread:00}";
            }

            // Shear bar count and diameter are each padded to two digits, so 2 bars of diameter 8
            // give "0208".
            var shearbarDiameter = $"{assignment.Properties.Shearbars:00}{assignment.Properties.ShearbarDiameter:00}";

            return
                $"HIT-{assignment.Properties.InsulatingWidth} {assignment.Properties.MainType}{mainType}-{shearbarDiameter}-{height:00}";
        }
    }
}
