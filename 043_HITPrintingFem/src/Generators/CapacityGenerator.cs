/*
 * Turns the laying sections of slab elements into shear and moment capacity bands, with matching
 * legends, for printing. The public Generate creates the four output lists. It then walks each
 * laying section and each of its elements through the protected overloads, which append to those
 * shared lists in input order. Finally it hands all four lists to ManipulateOutputAfterGeneration.
 * Subclasses can shift element positions through GetElementValues or post-process the output
 * through that final hook.
 */
using SellaVia.Measurement;
using HIT.Contract;
using HIT.Project;
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;

namespace HIT.Printing.Fem.Generators
{
	internal class CapacityGenerator : ICapacityGenerator
	{
		/// <summary>
		/// Every number written into capacities is converted to these units, and each new legend
		/// receives this same instance.
		/// </summary>
		public IMeasurementSettings Units { get; set; } = new MeasurementSettings();

		private readonly IElementLegendPositionProvider m_elementLegendPositionProvider;

		public CapacityGenerator(IElementLegendPositionProvider elementLegendPositionProvider)
		{
			m_elementLegendPositionProvider = elementLegendPositionProvider;
		}


		public void Generate(
			HitPosition position,
			IEnumerable<ILayingSection> layingSections,
			Func<PointF, float> sideSelector,
			out List<IElementCapacity> vCapacities,
			out List<IElementCapacity> mCapacities,
			out List<IElementLegend> vLegend,
			out List<IElementLegend> mLegend)
		{
			vLegend = new List<IElementLegend>();
			mLegend = new List<IElementLegend>();
			vCapacities = new List<IElementCapacity>();
			mCapacities = new List<IElementCapacity>();

			foreach (var layingSection in layingSections)
			{
				Generate(position, layingSection, sideSelector, vCapacities, mCapacities, vLegend, mLegend);
			}

			// Runs once, after all sections are done, so an override sees the complete lists; the
			// base version leaves them unchanged.
			ManipulateOutputAfterGeneration(vCapacities, mCapacities, vLegend, mLegend);
		}

		protected virtual void Generate(
			HitPosition position,
			ILayingSection layingSection,
			Func<PointF, float> sideSelector,
			List<IElementCapacity> vCapacities,
			List<IElementCapacity> mCapacities,
			List<IElementLegend> vLegend,
			List<IElementLegend> mLegend)
		{
			// The selector picks one coordinate of the section start point, and that value is read
			// as millimetres; element offsets are added to it later.
			var layingSectionStart = Linear.Create(sideSelector(layingSection.StartPoint), Linear.mm);

			foreach (var selectableElement in layingSection.ElementList)
			{
				Generate(position, selectableElement, layingSectionStart, vCapacities, mCapacities, vLegend, mLegend);
			}
		}

		protected virtual void Generate(
			HitPosition position,
			ISelectableHitElement selectableElement,
			Linear layingSectionStart,
			List<IElementCapacity> vCapacities,
			List<IElementCapacity> mCapacities,
			List<IElementLegend> vLegend,
			List<IElementLegend> mLegend)
		{
			// An element that is not an IHit2Element produces neither a capacity nor a legend
			// entry.
			if (!(selectableElement.Element is IHit2Element element))
				return;

			var position_raw = m_elementLegendPositionProvider.GetPosition(element);

			GetElementValues(
				position,
				selectableElement,
				layingSectionStart,
				out var start,
				out var end,
				out var minV,
				out var maxV,
				out var minM,
				out var maxM);

			// Only vLegend is searched, but mLegend gets an entry at the same time, so both lists
			// hold one legend per element Type in matching order. The first element of a Type
			// creates both legends with its legend position; later elements of that Type are added
			// to the existing legends.
			if (!vLegend.Where(n => n.Type == element.Type).Any())
			{
				vLegend.Add(new ElementLegendShearForce(element)
				{
					Units = Units,
					Position = position_raw
				});

				mLegend.Add(new ElementLegendMoment(element)
				{
					Units = Units,
					Position = position_raw
				});

			}
			else
			{
				var vElLegend = vLegend.Where(n => n.Type == element.Type).First() as ElementLegendBase;
				var mElLegend = mLegend.Where(n => n.Type == element.Type).First() as ElementLegendBase;

				vElLegend.Add(element);
				mElLegend.Add(element);
			}

			// The legend position string must parse as an integer, or int.Parse throws; the
			// resulting number ties each capacity band to its legend.
			var position_int = int.Parse(position_raw);
			vCapacities.Add(new ElementCapacity()
			{
				Start = start.get_Value(Units.LinearUnit),
				End = end.get_Value(Units.LinearUnit),
				Min = minV.get_Value(Units.LineloadUnit),
				Max = maxV.get_Value(Units.LineloadUnit),
				LegendNumber = position_int,
			});
			mCapacities.Add(new ElementCapacity()
			{
				Start = start.get_Value(Units.LinearUnit),
				End = end.get_Value(Units.LinearUnit),
				Min = minM.get_Value(Units.LineMomentUnit),
				Max = maxM.get_Value(Units.LineMomentUnit),
				LegendNumber = position_int,
			});
		}

		protected virtual void GetElementValues(
			HitPosition position,
			ISelectableHitElement selectableElement,
			Linear layingSectionStart,
			out Linear start,
			out Linear end,
			out Lineload minV,
			out Lineload maxV,
			out LineMoment minM,
			out LineMoment maxM)
		{
			var element = (IHit2Element)selectableElement.Element;

			// E.g. a section starting at 1000 mm, with xStart 250 and xEnd 900, gives a start of
			// 1250 mm and an end of 1900 mm.
			start = Linear.Create(layingSectionStart.get_Value(Linear.mm) + selectableElement.xStart, Linear.mm);
			end = Linear.Create(layingSectionStart.get_Value(Linear.mm) + selectableElement.xEnd, Linear.mm);

			// The negative and positive allowable values become each band's Min and Max, created
			// in kN/m and kNm/m and converted to Units on output.
			minV = Lineload.Create(element.allow_Vminus, Lineload.kN_m);
			maxV = Lineload.Create(element.allow_Vplus, Lineload.kN_m);
			minM = LineMoment.Create(element.allow_Mminus, LineMoment.kNm_m);
			maxM = LineMoment.Create(element.allow_Mplus, LineMoment.kNm_m);
		}

		protected virtual void ManipulateOutputAfterGeneration(
			List<IElementCapacity> vCapacities,
			List<IElementCapacity> mCapacities,
			List<IElementLegend> vLegend,
			List<IElementLegend> mLegend)
		{
		}
	}
}
