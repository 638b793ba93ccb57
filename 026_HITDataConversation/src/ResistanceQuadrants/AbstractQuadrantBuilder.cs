/*
 * Turns one element's moment and shear values into per-quadrant records for the resistance
 * quadrant table. The base class sets the signs for each quadrant number. Each subclass decides
 * which quadrants an element type gets and which of m1, m2, v1, v2 go into each. ConversationCore
 * picks the subclass by the element's main-type key.
 */
using System;
using System.Collections.Generic;

namespace HIT.Data.Conversation.ResistanceQuadrants
{
	public abstract class AbstractQuadrantBuilder
	{
		#region <Methods>

		public abstract IEnumerable<QuadrantData> GetQuadrants(Int32 elementId, Double m1, Double m2, Double v1, Double v2);

		#endregion
		#region <Helper>

		/// <summary>
		/// Ignores the incoming signs and sets them by quadrant: 1 is (+M, +V), 2 is (-M, +V), 3 is
		/// (-M, -V), 4 is (+M, -V). For example, m1 = 5 and v1 = 3 in quadrant 3 become -5 and -3.
		/// Any other number throws ArgumentOutOfRangeException.
		/// </summary>
		protected void ConvertData(Int32 quadrantNr, ref Double m1, ref Double m2, ref Double v1, ref Double v2)
		{
			switch (quadrantNr)
			{
				case 1:
					m1 = Math.Abs(m1);
					m2 = Math.Abs(m2);
					v1 = Math.Abs(v1);
					v2 = Math.Abs(v2);
					break;
				case 2:
					m1 = -Math.Abs(m1);
					m2 = -Math.Abs(m2);
					v1 = Math.Abs(v1);
					v2 = Math.Abs(v2);
					break;
				case 3:
					m1 = -Math.Abs(m1);
					m2 = -Math.Abs(m2);
					v1 = -Math.Abs(v1);
					v2 = -Math.Abs(v2);
					break;
				case 4:
					m1 = Math.Abs(m1);
					m2 = Math.Abs(m2);
					v1 = -Math.Abs(v1);
					v2 = -Math.Abs(v2);
					break;
				default:
					throw new ArgumentOutOfRangeException();
			}
		}

		protected QuadrantData Create(Int32 elementId, Int32 quadrantNr, Double m1, Double m2, Double v1, Double v2)
		{
			ConvertData(quadrantNr, ref m1, ref m2, ref v1, ref v2);
			return new QuadrantData()
			{
				ElementId = elementId,
				QuadrantNr = quadrantNr,
				M1 = m1,
				M2 = m2,
				V1 = v1,
				V2 = v2
			};
		}

		#endregion
	}

	public class MvQuadrantBuilder : AbstractQuadrantBuilder
	{
		public override IEnumerable<QuadrantData> GetQuadrants(Int32 elementId, Double m1, Double m2, Double v1, Double v2)
		{
			// One quadrant-1 record, with all four values passed through as positive.
			return new[]
			{
				Create(elementId, 1, m1, m2, v1, v2),
			};
		}
	}

	public class ZvQuadrantBuilder : AbstractQuadrantBuilder
	{
		public override IEnumerable<QuadrantData> GetQuadrants(Int32 elementId, Double m1, Double m2, Double v1, Double v2)
		{
			// Moments are set to zero, so quadrants 1 and 2 carry the same positive V1 and V2 and
			// differ in QuadrantNr.
			return new[]
			{
				Create(elementId, 1, .0, .0, v1, v2),
				Create(elementId, 2, .0, .0, v1, v2)
			};
		}
	}

	public class ZDQuadrantBuilder : AbstractQuadrantBuilder
	{
		public override IEnumerable<QuadrantData> GetQuadrants(Int32 elementId, Double m1, Double m2, Double v1, Double v2)
		{
			// v1 fills both shear columns of the positive-shear quadrants 1 and 2, and v2 those of
			// the negative-shear quadrants 3 and 4; the moments are zero.
			return new[]
			{
				Create(elementId, 1, .0, .0, v1, v1),
				Create(elementId, 2, .0, .0, v1, v1),
				Create(elementId, 3, .0, .0, v2, v2),
				Create(elementId, 4, .0, .0, v2, v2)
			};
		}
	}

	public class DdQuadrantBuilder : AbstractQuadrantBuilder
	{
		public override IEnumerable<QuadrantData> GetQuadrants(Int32 elementId, Double m1, Double m2, Double v1, Double v2)
		{
			// m1 goes to the positive-moment quadrants 1 and 4, and m2 to the negative-moment
			// quadrants 2 and 3. For example, m1 = 10, m2 = 8, v1 = 4, v2 = 6 give quadrant 2 as M
			// = -8, V = 4.
			return new[]
			{
				Create(elementId, 1, m1, m1, v1, v1),
				Create(elementId, 2, m2, m2, v1, v1),
				Create(elementId, 3, m2, m2, v2, v2),
				Create(elementId, 4, m1, m1, v2, v2)
			};
		}
	}

	public class MdQuadrantBuilder : AbstractQuadrantBuilder
	{
		public override IEnumerable<QuadrantData> GetQuadrants(Int32 elementId, Double m1, Double m2, Double v1, Double v2)
		{
			// Only the positive-moment quadrants 1 and 4 are produced, both with m2, paired with
			// v1 and v2.
			return new[]
			{
				Create(elementId, 1, m2, m2, v1, v1),
				Create(elementId, 4, m2, m2, v2, v2)
			};
		}
	}
}
