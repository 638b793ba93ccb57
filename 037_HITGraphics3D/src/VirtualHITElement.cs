/*
 * Describes one laid HIT element for 3D placement. It looks up the laying section and the
 * selectable element by index in the selection service, fetches the matching graphic element, and
 * converts millimetre values to metres. X is the element length or, for edge pieces, the section's
 * Y span less the depth; Y is the element height, and Z is the shared element depth. StartPointX
 * and StartPointY place the element relative to the slab, branching on geometry case, laying
 * direction and edge index.
 */
using SellaVia.Measurement;
using HIT.Contract;
using HIT.Data;
using HIT.Data.Graphic;
using HIT.Project;
using HIT.Services;

namespace HIT.Graphics3D
{
    internal class VirtualHITElement : VirtualElementBase
    {
        private ISelectableHitElement _selectableHitElement;
        private ILayingSection _layingSection;
        private IHitSelection _hitSelection;
        private IGraphicElement _graphicElement;
        /// <summary>
        /// Edge index: 0 and 1 measure the length from xStart to xEnd, other values use the
        /// section's Y span, and 2 selects separate corner offsets in Case5.
        /// </summary>
        private int _edge = 0;

        public VirtualHITElement(int layingSection, int selectableHitElement, int edge) : this(layingSection, selectableHitElement)
        {
            _edge = edge;
        }

        public VirtualHITElement(int layingSection, int selectableHitElement)
            : base()
        {
            _hitSelection = ApplicationServices.getSingletonService<IHitSelection>();
            _layingSection = _hitSelection.LayingSelectionList[layingSection];
            // The element is taken from the same laying section stored above, so the two fields
            // always refer to each other.
            _selectableHitElement = _hitSelection.LayingSelectionList[layingSection].ElementList[selectableHitElement];

            var dataReaderContract = ApplicationServices.getSingletonService<IHitGraphicDataBase>();
            // Without a graphic database service, GraphicElement stays null.
            if (dataReaderContract != null)
            {
                _graphicElement = dataReaderContract.GetGraphicElement(_selectableHitElement.Element);
            }
        }


        public override double X
        {
            get
            {
                // Inputs are millimetres, so dividing by 1000 gives metres: xStart 1000 and xEnd
                // 3000 give 2. For other edges, a 3000 mm section span in Y with depth Z = 0.2
                // gives 2.8.
                if (_edge == 0 || _edge == 1)
                    return (_selectableHitElement.xEnd - _selectableHitElement.xStart) / 1000;
                else
                    return (_layingSection.EndPoint.Y - _layingSection.StartPoint.Y) / 1000f - Z;
            }
        }

        public override double Y
        {
            // The 1000.0 divisor keeps the result floating point; h = 160 gives 0.16.
            get { return _selectableHitElement.Element.h / 1000.0; }
        }

        public override double Z
        {
            // Every HIT element uses the single depth supplied by Graphic3DManager.
            get { return Graphic3DManager.GetHITElementDepth(); }
        }

        public ISelectableHitElement Element
        {
            get { return _selectableHitElement; }
        }

        public double StartPointX
        {
            get { return GetStartPointX(); }
        }

        public double StartPointY
        {
            get { return GetStartPointY(); }
        }

        public string Direction
        {
            get
            {
                return _layingSection.Direction;
            }
        }

        public IGraphicElement GraphicElement
        {
            get { return _graphicElement; }
        }
        /// <summary>
        /// Each branch starts at minus half the slab width, then adds the section's start X and,
        /// for elements laid along X, the element's xStart, all converted from millimetres. Case1
        /// uses half the section's X span instead of a slab width. For example, width 4.0 m, start
        /// X 500 and xStart 1000 give -2.0 + 0.5 + 1.0 = -0.5.
        /// </summary>
        private double GetStartPointX()
        {
            switch (this.Position.Geometry.GeometryCase)
            {
                case "Case1_1":
                case "Case1_2":
                case "Case1_3":
                    return -((_layingSection.EndPoint.X - _layingSection.StartPoint.X) / 2.0 / 1000f) + (_layingSection.StartPoint.X / 1000f) + _selectableHitElement.xStart / 1000D;
                case "Case6":
                case "Case2":
                    var c2Geometry = this.Position.Geometry.GetComponentObject<Case2SlabGeometrie>();
                    return -(c2Geometry[Linear.m] / 2.0) + (_layingSection.StartPoint.X / 1000f) + _selectableHitElement.xStart / 1000D;
                case "Case3":
                    var c3Geometry = this.Position.Geometry.GetComponentObject<Case3SlabGeometrie>();
                    switch (_layingSection.Direction.ToLower())
                    {
                        case "x":
                            return -(((Case2SlabGeometrie)c3Geometry)[Linear.m] / 2.0) + (_layingSection.StartPoint.X / 1000f) + _selectableHitElement.xStart / 1000D;
                        // Corner sections ignore xStart. Every other direction shifts back by half
                        // the element depth Z instead of adding xStart.
                        case "eck":
                            return -(((Case2SlabGeometrie)c3Geometry)[Linear.m] / 2.0) + (_layingSection.StartPoint.X / 1000f);
                        default:
                            return -(((Case2SlabGeometrie)c3Geometry)[Linear.m] / 2.0) + (_layingSection.StartPoint.X / 1000f) - Z / 2;
                    }
                case "Case4":
                    var c4Geometry = this.Position.Geometry.GetComponentObject<Case4SlabGeometrie>();
                    switch (_layingSection.Direction.ToLower())
                    {
                        case "x":
                            return -(c4Geometry[Linear.m] / 2.0) + (_layingSection.StartPoint.X / 1000f) + _selectableHitElement.xStart / 1000D;
                        case "eck":
                            return -(c4Geometry[Linear.m] / 2.0) + (_layingSection.StartPoint.X / 1000f);
                        default:
                            return -(c4Geometry[Linear.m] / 2.0) + (_layingSection.StartPoint.X / 1000f) - Z / 2;
                    }
                case "Case5":
                    var c5Geometry = this.Position.Geometry.GetComponentObject<Case5SlabGeometrie>();
                    // Direction is matched case-sensitively here. "x", or "ECK" with an edge other
                    // than 2, adds xStart. "ECK" with edge 2 adds xEnd less half the depth.
                    // Everything else is only offset by half the depth.
                    if (_layingSection.Direction == "x" || (_layingSection.Direction == "ECK" && _edge != 2))
                        return -(((Case2SlabGeometrie)c5Geometry)[Linear.m] / 2.0) + (_layingSection.StartPoint.X / 1000f) + _selectableHitElement.xStart / 1000D;
                    else if (_layingSection.Direction == "ECK" && _edge == 2)
                        return -(((Case2SlabGeometrie)c5Geometry)[Linear.m] / 2.0) + (_layingSection.StartPoint.X / 1000f) + _selectableHitElement.xEnd / 1000D - Z / 2;
                    else
                        return -(((Case2SlabGeometrie)c5Geometry)[Linear.m] / 2.0) + (_layingSection.StartPoint.X / 1000f) - Z / 2;
                default:
                    return 0.0;

            }
        }

        /// <summary>
        /// Case3 and Case4 return 0 for sections along "x". Otherwise they count back from the slab
        /// length by the section's start Y and xStart, then add half the depth. For example, L =
        /// 5.0 m, start Y 1000, xStart 500 and Z = 0.2 give 3.6. Case5 starts from half the length
        /// instead, and all other cases return 0.
        /// </summary>
        private double GetStartPointY()
        {
            switch (this.Position.Geometry.GeometryCase)
            {
                case "Case3":
                    var c3Geometry = this.Position.Geometry.GetComponentObject<Case3SlabGeometrie>();
                    if (_layingSection.Direction == "x")
                        return 0;
                    else
                        return c3Geometry.get_L(Linear.m) - (_layingSection.StartPoint.Y / 1000f) - _selectableHitElement.xStart / 1000D + Z / 2;
                case "Case4":
                    var c4Geometry = this.Position.Geometry.GetComponentObject<Case4SlabGeometrie>();
                    if (_layingSection.Direction == "x")
                        return 0;
                    else
                        return c4Geometry.get_L(Linear.m) - (_layingSection.StartPoint.Y / 1000f) - _selectableHitElement.xStart / 1000D + Z / 2;
                case "Case5":
                    var c5Geometry = this.Position.Geometry.GetComponentObject<Case5SlabGeometrie>();
                    switch (_layingSection.Direction.ToLower())
                    {
                        case "x":
                            return c5Geometry.get_L(Linear.m) / 2.0 - (_layingSection.StartPoint.Y / 1000f) - Z / 2;
                        case "eck":
                            // Corner elements that implement IHit2CornerElement get no depth
                            // offset, edge 2 subtracts the full depth, and other corner pieces
                            // subtract half of it.
                            if (_selectableHitElement.Element is IHit2CornerElement)
                                return c5Geometry.get_L(Linear.m) / 2.0 - (_layingSection.StartPoint.Y / 1000f);
                            else if (_edge == 2)
                                return c5Geometry.get_L(Linear.m) / 2.0 - (_layingSection.StartPoint.Y / 1000f) - Z;
                            else
                                return c5Geometry.get_L(Linear.m) / 2.0 - (_layingSection.StartPoint.Y / 1000f) - Z / 2;
                        default:
                            return c5Geometry.get_L(Linear.m) / 2.0 - (_layingSection.StartPoint.Y / 1000f) - _selectableHitElement.xStart / 1000D;
                    }
                default:
                    return 0;
            }
        }

    }
}
