/*
 * Builds the 3D model of one element in a laying section: a base mesh sized from a
 * VirtualHITElement, plus detail parts that are added as further children of Model (tension bars,
 * shear bars, IDSLs entries and anchors). The constructor resolves the element's main type, takes
 * the base color for that type from the 3D options, and binds Material and BackMaterial one-way to
 * that color option. It then adds the base geometry, builds the details through CreateScElement or
 * CreateHITElement, and finally calls Refresh. Refresh re-reads the virtual element, resizes the
 * mesh and places and rotates it through TransformElement. Detail offsets are in metres, converted
 * from millimetre source values.
 */
using Hardcodet.Util.Dependencies;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Diagnostics;
using System.Windows.Media.Media3D;
using System.Windows.Media;
using SellaVia.Measurement;
using HIT.Project;
using HIT.Contract;
using HIT.Contract.Sc;
using HIT.Data.Graphic.Sc;
using HIT.Services;
using LinearMeasurement = SellaVia.Measurement.MeasurementBase<SellaVia.Measurement.Linear, SellaVia.Measurement.MeasurementUnit<SellaVia.Measurement.Linear>>;

namespace HIT.Graphics3D
{
    /// <summary>
    /// Visual representation of an HIT-element. Provides the geometry and sets the material properties. 
    /// </summary>
    internal partial class VisualHITElement : VisualElementBase
    {
        #region Variables

        /// <summary>
        /// Base mesh model. It is added to Model before any detail part. TestHit identifies picks
        /// on the element by the Positions of this mesh's geometry.
        /// </summary>
        GeometryModel3D _hitElementGeometry;
        /// <summary>
        /// Supplies the element data, the dimensions X/Y/Z, the start point, the direction and the
        /// position geometry. Refresh has it re-read those values before the mesh is resized.
        /// </summary>
        VirtualHITElement _virtualHitElement;
        int _elementIndex;
        int _layingSectionIndex;
        /// <summary>
        /// Edge marker. 0 selects the two-argument VirtualHITElement constructor. 1 together with
        /// direction "ECK" mirrors tension bars and anchors. 2 forces the 90° y-direction rotation
        /// in TransformElement.
        /// </summary>
        int _edge;
        /// <summary>
        /// Set once in the constructor from the resolved element. It decides the 180° flips in
        /// TransformElement.
        /// </summary>
        readonly bool m_isOnHead;

        /// <summary>
        /// Concrete mesh type chosen by getMesh. Refresh sets its Size, and its Geometry becomes
        /// the geometry of _hitElementGeometry.
        /// </summary>
        PolystyreneShapeHITMesh m_hitMesh;

        IOptionsService m_optionsService;
        /// <summary>
        /// Holds the two color bindings for Material and BackMaterial, so they stay referenced as
        /// long as this object does.
        /// </summary>
        readonly List<LambdaBinding> m_bindings;
        /// <summary>
        /// Main type used after construction by CreateHITElement (the "HT" check and the choice of
        /// CSB mesh) and by the tooltip. It keeps "MV" if the constructor matches none of the four
        /// element kinds.
        /// </summary>
        string hit2Type = "MV";

        #endregion Variables

        #region Construction

        /// <summary>
        /// Every step reads _virtualHitElement, so it must exist before the mesh, the color and the
        /// details are set up. Refresh runs last, so the transformation is applied only after the
        /// detail children exist.
        /// </summary>
        public VisualHITElement(int layingSectionIndex, int elementIndex, int edge)
        {
            m_bindings = new List<LambdaBinding>();
            m_optionsService = ApplicationServices.getSingletonService<IOptionsService>();
            _elementIndex = elementIndex;
            _layingSectionIndex = layingSectionIndex;
            _edge = edge;


            if (edge == 0)
            {
                _virtualHitElement = new VirtualHITElement(_layingSectionIndex, _elementIndex);
            }
            else {
                _virtualHitElement = new VirtualHITElement(_layingSectionIndex, _elementIndex, edge);
            }            

            m_hitMesh = getMesh(_virtualHitElement);                        

            // Geometry
            _hitElementGeometry = new GeometryModel3D();
            // This local shadows the field. When no element kind matches, the local stays empty,
            // so GetColor and GetBinding fall back to the DEFAULT color, while the field keeps
            // "MV".
            var hit2Type = string.Empty;
            // The kinds are tested in order and the first match wins. Each match copies the main
            // type into the local and the field, and reads the on-head flag from the wrapped
            // element.
            if (_virtualHitElement.Element is ISelectableHitElement<IHit2Element>)
            {
                hit2Type = ((_virtualHitElement.Element as ISelectableHitElement<IHit2Element>).Element as IHitElement).MainType;
                this.hit2Type = hit2Type;
                m_isOnHead = (_virtualHitElement.Element as ISelectableHitElement<IHit2Element>).Element.IsElementOnTheHead;
            }
            else if (_virtualHitElement.Element is ISelectableHitElement<IHitElement>) {
                hit2Type = (_virtualHitElement.Element as ISelectableHitElement<IHitElement>).Element.MainType;
                this.hit2Type = hit2Type;
                m_isOnHead = (_virtualHitElement.Element as ISelectableHitElement<IHitElement>).Element.IsElementOnTheHead;
            }
            else if (_virtualHitElement.Element is ISelectableHitElement<IHTElement>) {
                hit2Type = (_virtualHitElement.Element as ISelectableHitElement<IHTElement>).Element.MainType;
                this.hit2Type = hit2Type;
                m_isOnHead = (_virtualHitElement.Element as ISelectableHitElement<IHTElement>).Element.IsElementOnTheHead;
            }
            else if (_virtualHitElement.Element is ISelectableHitElement<IScElement>)
            {
                hit2Type = (_virtualHitElement.Element as ISelectableHitElement<IScElement>).Element.MainType;
                this.hit2Type = hit2Type;
                m_isOnHead = (_virtualHitElement.Element as ISelectableHitElement<IScElement>).Element.IsElementOnTheHead;
            }
            var elementColor = GetColor(hit2Type);
            // Elements with odd zero-based indices (1, 3, 5, …) are darkened to 90% so neighbours
            // can be told apart. For example, R=200 becomes 180, and 255 becomes 229 because the
            // byte cast truncates 229.5. Alpha is kept.
            if ((_elementIndex + 1) % 2 == 0)
            {
                elementColor = Color.FromArgb(elementColor.A, (byte)(elementColor.R * 0.9), (byte)(elementColor.G * 0.9), (byte)(elementColor.B * 0.9));
            }
            var material = new DiffuseMaterial(new SolidColorBrush(elementColor));
           
            _hitElementGeometry.Material = material;
            _hitElementGeometry.BackMaterial = material;            

            // Binds one-way from the color option for this main type to Material. The converter
            // repeats the odd-index darkening, so a color taken from the options looks the same as
            // the initial one.
            m_bindings.Add(LambdaBinding.BindOneWay<Color, Material>(
                GetBinding(hit2Type),
                () => _hitElementGeometry.Material,
                (colorValue) =>
                {
                    if ((_elementIndex + 1) % 2 == 0)
                    {
                        colorValue = Color.FromArgb(colorValue.A, (byte)(colorValue.R * 0.9), (byte)(colorValue.G * 0.9), (byte)(colorValue.B * 0.9));
                    }
                    return new DiffuseMaterial(new SolidColorBrush(colorValue));
            }));

            // Same binding for BackMaterial, so faces seen from behind follow the same option
            // color.
            m_bindings.Add(LambdaBinding.BindOneWay<Color, Material>(
                    GetBinding(hit2Type),
                    () => _hitElementGeometry.BackMaterial,
                    (colorValue) =>
                    {
                        if ((_elementIndex + 1) % 2 == 0)
                        {
                            colorValue = Color.FromArgb(colorValue.A, (byte)(colorValue.R * 0.9), (byte)(colorValue.G * 0.9), (byte)(colorValue.B * 0.9));
                        }
                        return new DiffuseMaterial(new SolidColorBrush(colorValue));
                    }));   
         

            Model.Children.Add(_hitElementGeometry);

            var graphicElement = _virtualHitElement.GraphicElement;
            // Without graphic data only the plain base mesh is shown, and no detail children are
            // built.
            if (graphicElement != null)
            {
                //base modell wird bei Content wieder rein gelden, wenn Detailmodell unten fertig angehängt ist
                Content = null;
                // Elements whose graphic data is IScGraphicElement get their details from
                // CreateScElement. Every other graphic element goes through CreateHITElement. Both
                // receive the base material.
                if (graphicElement is IScGraphicElement)
                {
                    CreateScElement(graphicElement, material);
                }
                else
                {
                    CreateHITElement(graphicElement, material);
                }
                Content = Model;
            }
            //transformation auf ganze mesh wird erst gesetzt, wenn die details schon erstellt sind

            Refresh();
        }

        #endregion Construction

        #region Properties
        public int ElementIndex
        {
            get { return _elementIndex; }
        }

        public int LayingSectionIndex
        {
            get { return _layingSectionIndex; }
        }
        #endregion Properties

        #region Methods


        /// <summary>
        /// Create model for a HIT element
        /// </summary>
        /// <param name="graphicElement"></param>
        /// <param name="material"></param>
        private void CreateHITElement(IGraphicElement graphicElement, DiffuseMaterial material)
        {
            //bewehrung
            var tensionBars = GetSpecificItem<ITensionBarList>(graphicElement);
            // The running barXOffset is built from each bar's dx converted from millimetres to
            // metres, so dx is the spacing from the previous bar. For example, dx values of 100
            // and 200 mm place bars at 0.1 m and 0.3 m. The loop stops at the first bar past the
            // element width X, and later bars are skipped.
            if (tensionBars != null)
            {
                var barXOffset = 0.0;
                // Tension bars start from +Y/2 and are shifted by each bar's own y (mm converted
                // to m). Shear bars and anchors start from -Y/2 instead.
                var barYOffset = _virtualHitElement.Y / 2;
                foreach (var tensionBar in tensionBars)
                {


                    barXOffset += LinearMeasurement.Convert(tensionBar.dxPoint.dx, Linear.mm, Linear.m);
                    if (barXOffset > _virtualHitElement.X)
                    {
                        break;
                    }

                    //zeichne OD / OU bewehrung als gekrümmten balken
                    if (graphicElement.BaseInfo.Type.Contains("OU") || graphicElement.BaseInfo.Type.Contains("OD"))
                    {

                        var td = new TensionBarOuOd3D(tensionBar);
                        td.Transformation.OffsetX = barXOffset;
                        td.Transformation.OffsetZ = barYOffset - (LinearMeasurement.Convert(tensionBar.dxPoint.y, Linear.mm, Linear.m));
                        td.rotateX(90);

                        Model.Children.Add(td.Content);
                    }
                    else
                    {
                        var td = new TensionBar3D(tensionBar);
                        td.Transformation.OffsetX = barXOffset;
                        // For "ECK" elements on edge 1 the bar is shifted 0.08 m and flipped. It
                        // is rotated -90° about X instead of +90°, then turned 180° about Z around
                        // the point at half the element length (mm converted to m). This mirrors
                        // the bar along the element.
                        if (_virtualHitElement.Direction == "ECK" && _edge == 1)
                        {
                            td.Transformation.OffsetX += 0.08;
                        }
                        td.Transformation.OffsetZ = barYOffset - (LinearMeasurement.Convert(tensionBar.dxPoint.y, Linear.mm, Linear.m));

                        if (_virtualHitElement.Direction == "ECK" && _edge == 1)
                        {
                            td.rotateX(-90);
                            td.centerRotationZ(new Point3D(LinearMeasurement.Convert(graphicElement.BaseInfo.Element.Length / 2, Linear.mm, Linear.m), 0, 0));
                            td.rotateZ(180);
                        }
                        else
                        {
                            td.rotateX(90);
                        }
                        Model.Children.Add(td.Content);
                    }
                }
            }

            var shearBars = GetSpecificItem<IShearReinforcementList>(graphicElement);
            if (shearBars != null)
            {
                var barXOffset = 0.0;
                // Shear bars get no Z offset in the non-HT branch. Only X and Y are set from the
                // running offsets.
                var barYOffset = -_virtualHitElement.Y / 2;
                // The mirror axis distance is seeded from the first bar that is not mirrored.
                // Without such a bar it starts at 0.
                var mirrorAxisDistance = shearBars.Any(bar => !bar.Mirrored) ? new ShearBar3D(shearBars.First(bar => !bar.Mirrored), 0.0).MirrorAxisDistance : 0.0;
                foreach (var sb in shearBars)
                {
                    barXOffset += LinearMeasurement.Convert(sb.dX, Linear.mm, Linear.m);
                    if (barXOffset > _virtualHitElement.X)
                    {
                        break;
                    }
                    var ds = new ShearBar3D(sb, mirrorAxisDistance);
                    // Each bar is built with the largest mirror-axis distance seen so far. Because
                    // the value only grows, later bars never use a smaller axis than earlier ones.
                    mirrorAxisDistance = Math.Max(mirrorAxisDistance, ds.MirrorAxisDistance);

                    // For main type "HT" the bar is aligned to the element instead of being placed
                    // along it. The accumulated barXOffset only serves the cut-off check here. The
                    // alignment offsets are computed from the unrotated bounds, before the two 90°
                    // rotations change them.
                    if (hit2Type == "HT")
                    {
                        ds.rotateX(0);
                        ds.rotateY(0);
                        ds.rotateZ(0);
                        // Length and h are in millimetres, so dividing by 2000 gives half the
                        // value in metres. For example, Length 1000 mm gives 0.5 m, centring the
                        // bar's X extent on the element. Diameter/4000 is a quarter of the
                        // diameter in metres.
                        var offsetAlignX = -ds.Content.Bounds.SizeX / 2 + _virtualHitElement.Element.Element.Length / 2000d;
                        var offsetAlignZ = -sb.Diameter / 4000d;
                        var offsetAlignY = (-_virtualHitElement.Element.Element.h / 2000d) + sb.dY / 1000d - (ds.Content.Bounds.SizeY / 2);

                        // The Z rotation's axis point is passed through the transformation that
                        // already includes the Y rotation, so the second turn pivots on the point
                        // where the bounds centre lies after the first turn.
                        var rotationAxis = new Point3D(ds.Transformation.OffsetX + ds.Content.Bounds.SizeX / 2, ds.Transformation.OffsetY + ds.Content.Bounds.SizeY / 2, ds.Transformation.OffsetZ + ds.Content.Bounds.SizeZ / 2);
                        ds.rotateY(rotationAxis, 90);
                        var m = ds.Transformation.Value;
                        rotationAxis = m.Transform(rotationAxis);
                        ds.rotateZ(rotationAxis, 90);

                        // Setting the offsets after the rotations overwrites any translation the
                        // rotations left, so the final position is exactly the computed alignment.
                        ds.Transformation.OffsetX = offsetAlignX;
                        ds.Transformation.OffsetY = offsetAlignY;
                        ds.Transformation.OffsetZ = offsetAlignZ;
                    }

                    else
                    {
                        ds.Transformation.OffsetX = barXOffset;
                        ds.Transformation.OffsetY = barYOffset;
                    }
                    Model.Children.Add(ds.Content);
                }
            }

            var dsls = GetSpecificItem<IDSLs>(graphicElement);
            // Entries are built only when the list is non-empty, because the mesh length and the
            // base Y offset are both read from entry 0.
            if (dsls != null && dsls.DLSList.Count > 0)
            {
                // Reassigning the parameter affects only the parts created below. The base mesh
                // keeps its own material.
                material = new DiffuseMaterial(new SolidColorBrush(Colors.Gray));
                    // The choice of mesh is case-insensitive: a main type ending in "x" or "X"
                    // (for example "MVX") selects the x variant. A single mesh instance is shared
                    // by every wrapper created in the loop.
                    var csbHit2 = hit2Type.ToLower().EndsWith("x") ? new CsbHit2xMesh() : new CsbHit2Mesh();
                    csbHit2.Length = dsls.DLSList[0].length;
                    var barXOffset = 0.0;
                    // Centres the mesh height in the element's Y span below the middle, then
                    // shifts it by the first entry's y (mm converted to m).
                    var barYOffset = -(_virtualHitElement.Y - csbHit2.Height) / 2 + dsls.DLSList[0].dxPoint.y / 1000d;
                    for (var i = 0; i < dsls.DLSList.Count; i++)
                    {
                        barXOffset += dsls.DLSList[i].dxPoint.dx / 1000d;
                        if (barXOffset > _virtualHitElement.X)
                        {
                            break;
                        }
                        var csb = new MeshWrapper3D<CsbHit2Mesh>(csbHit2, material);
                        // Mirrored entries are turned 180° about Z, so they face the other way at
                        // the same offset.
                        if (dsls.DLSList[i].Mirrored)
                        {
                            csb.rotateZ(180);
                        }
                        csb.Center.OffsetX = barXOffset;
                        csb.Center.OffsetY = barYOffset;
                        Model.Children.Add(csb.Content);
                    }
            }

            var anchors = GetSpecificItem<IAnchors>(graphicElement);
            if (anchors != null)
            {
                // One AnchorMesh, with its values taken from anchors.Anchor, is shared by all
                // anchor wrappers.
                var anchorHit2 = new AnchorMesh();
                anchorHit2.Values = anchors.Anchor;
                material = new DiffuseMaterial(new SolidColorBrush(Colors.LightGray));
                var barXOffset = 0.0;
                var barYOffset = -_virtualHitElement.Y / 2;
                foreach (var anchor in anchors.dxPoint)
                {
                    barXOffset += LinearMeasurement.Convert(anchor.dx, Linear.mm, Linear.m);
                    if (barXOffset > _virtualHitElement.X)
                    {
                        // Returns instead of breaking. Anchors are the last block of this method,
                        // so only the remaining anchors are skipped.
                        return;
                    }
                    var anchorH2 = new MeshWrapper3D<AnchorMesh>(anchorHit2, material);
                    anchorH2.Center.OffsetY = barYOffset;
                    // Raises each anchor by half its length l (mm converted to m). The placement
                    // combines Center offsets (Y and Z) with Transformation offsets (X and Y).
                    anchorH2.Center.OffsetZ = LinearMeasurement.Convert(anchors.Anchor.l, Linear.mm, Linear.m) / 2;
                    // On "ECK" edge 1 the anchor position is measured back from the far end. For
                    // example, Length 1000 mm and barXOffset 0.1 give 1.0 - (0.08 + 0.1) = 0.82 m,
                    // which mirrors the near-end placement including the 0.08 m shift.
                    if (_virtualHitElement.Direction == "ECK" && _edge == 1)
                    {
                        anchorH2.Transformation.OffsetX = LinearMeasurement.Convert(graphicElement.BaseInfo.Element.Length, Linear.mm, Linear.m) - (0.08 + barXOffset);
                    }
                    else
                    {
                        anchorH2.Transformation.OffsetX = barXOffset;
                    }
                    anchorH2.Transformation.OffsetY = LinearMeasurement.Convert(anchor.y, Linear.mm, Linear.m);
                    Model.Children.Add(anchorH2.Content);
                }
            }
        }

        /// <summary>
        /// Refreshes the visual element based on it's properties state
        /// </summary>
        public override void Refresh()
        {
            // The order matters. The virtual element is refreshed first so X/Y/Z are current when
            // the size is read. The size is set before Geometry is read, so the assigned geometry
            // matches the new dimensions.
            _virtualHitElement.Refresh();
            m_hitMesh.Size = getSize(_virtualHitElement);
            TransformElement();

            _hitElementGeometry.Geometry = m_hitMesh.Geometry;
        }

        /// <summary>
        /// Returns the current option color for a main type. The match is exact and case-sensitive,
        /// and unknown or empty types get the DEFAULT color. It must stay in step with GetBinding,
        /// otherwise the initial color and the bound color differ.
        /// </summary>
        private Color GetColor(string mainType)
        {
            switch (mainType)
            {
                case "MV":
                    return m_optionsService.Options3D.MV_ElementColorOption.Value;
                case "MVX":
                    return m_optionsService.Options3D.MVX_ElementColorOption.Value;
                case "MVXL":
                    return m_optionsService.Options3D.MVXL_ElementColorOption.Value;

                case "MD":
                    return m_optionsService.Options3D.MD_ElementColorOption.Value;

                case "ZV":
                    return m_optionsService.Options3D.ZV_ElementColorOption.Value;
                case "ZD":
                    return m_optionsService.Options3D.ZD_ElementColorOption.Value;
                case "ZVX":
                    return m_optionsService.Options3D.ZVX_ElementColorOption.Value;
                case "ZDX":
                    return m_optionsService.Options3D.ZDX_ElementColorOption.Value;

                case "DD":
                    return m_optionsService.Options3D.DD_ElementColorOption.Value;

                case "BX":
                    return m_optionsService.Options3D.BX_ElementColorOption.Value;
                case "BX-MOD":
                    return m_optionsService.Options3D.BXMOD_ElementColorOption.Value;
                case "BX-ECK":
                    return m_optionsService.Options3D.BXECK_ElementColorOption.Value;
                case "BD":
                    return m_optionsService.Options3D.BD_ElementColorOption.Value;

                case "BQ":
                    return m_optionsService.Options3D.BQ_ElementColorOption.Value;
                case "BQshort":
                    return m_optionsService.Options3D.BQshort_ElementColorOption.Value;
                case "BQZ":
                    return m_optionsService.Options3D.BQZ_ElementColorOption.Value;
                case "BQZshort":
                    return m_optionsService.Options3D.BQZshort_ElementColorOption.Value;

                case "FK":
                    return m_optionsService.Options3D.FK_ElementColorOption.Value;

                case "VT":
                    return m_optionsService.Options3D.VT_ElementColorOption.Value;

                case "DVL":
                    return m_optionsService.Options3D.DVL_ElementColorOption.Value;
                case "DDL":
                    return m_optionsService.Options3D.DDL_ElementColorOption.Value;
                default:
                    return m_optionsService.Options3D.DEFAULT_ElementColorOption.Value;
            }
        }

        /// <summary>
        /// Returns the same option as GetColor, but as an expression, so the binding can follow
        /// later changes of that option. Unknown types bind to the DEFAULT color.
        /// </summary>
        private System.Linq.Expressions.Expression<Func<Color>> GetBinding(string mainType)
        {
            switch (mainType)
            {
                case "MV":
                    return () => m_optionsService.Options3D.MV_ElementColorOption.Value;
                case "MVX":
                    return () => m_optionsService.Options3D.MVX_ElementColorOption.Value;
                case "MVXL":
                    return () => m_optionsService.Options3D.MVXL_ElementColorOption.Value;

                case "MD":
                    return () => m_optionsService.Options3D.MD_ElementColorOption.Value;

                case "ZV":
                    return () => m_optionsService.Options3D.ZV_ElementColorOption.Value;
                case "ZD":
                    return () => m_optionsService.Options3D.ZD_ElementColorOption.Value;
                case "ZVX":
                    return () => m_optionsService.Options3D.ZVX_ElementColorOption.Value;
                case "ZDX":
                    return () => m_optionsService.Options3D.ZDX_ElementColorOption.Value;

                case "DD":
                    return () => m_optionsService.Options3D.DD_ElementColorOption.Value;

                case "BX":
                    return () => m_optionsService.Options3D.BX_ElementColorOption.Value;
                case "BX-MOD":
                    return () => m_optionsService.Options3D.BXMOD_ElementColorOption.Value;
                case "BX-ECK":
                    return () => m_optionsService.Options3D.BXECK_ElementColorOption.Value;
                case "BD":
                    return () => m_optionsService.Options3D.BD_ElementColorOption.Value;

                case "BQ":
                    return () => m_optionsService.Options3D.BQ_ElementColorOption.Value;
                case "BQshort":
                    return () => m_optionsService.Options3D.BQshort_ElementColorOption.Value;
                case "BQZ":
                    return () => m_optionsService.Options3D.BQZ_ElementColorOption.Value;
                case "BQZshort":
                    return () => m_optionsService.Options3D.BQZshort_ElementColorOption.Value;

                case "FK":
                    return () => m_optionsService.Options3D.FK_ElementColorOption.Value;

                case "VT":
                    return () => m_optionsService.Options3D.VT_ElementColorOption.Value;

                case "DVL":
                    return () => m_optionsService.Options3D.DVL_ElementColorOption.Value;
                case "DDL":
                    return () => m_optionsService.Options3D.DDL_ElementColorOption.Value;
                default:
                    return () => m_optionsService.Options3D.DEFAULT_ElementColorOption.Value;
            }
        }

        /// <summary>
        /// Transformiert die eigentliche Geometrie der Elemente
        /// </summary>
        private void TransformElement()
        {
            // The start point's Y value becomes the Z offset, so the plan coordinates map onto the
            // X/Z plane.
            Center.OffsetX = _virtualHitElement.StartPointX;
            Center.OffsetZ = _virtualHitElement.StartPointY;
            var h = _virtualHitElement.Position.Geometry.GetComponentObject<hHitGeometry>().get_h(Linear.m);
            var hHit = _virtualHitElement.Position.Geometry.GetComponentObject<hHitGeometry>()[Linear.m];
            var v = _virtualHitElement.Position.Geometry.GetComponentObject<hHitGeometry>().get_v(Linear.m);
            // Derives the vertical offset from v and the difference between h and hHit. For
            // example, v=0.5, h=0.3 and hHit=0.2 give 0.5 - 0.05 = 0.45 m.
            Center.OffsetY = v - (h - hHit) / 2;

            if (_virtualHitElement.Position.Geometry.GeometryCase == "Case4")
            {
                // Geometry case "Case4" moves the element 0.6 m plus half the element depth along
                // X.
                Center.OffsetX += 0.6 + Graphic3DManager.GetHITElementDepth() / 2;
            }

            //Rurecken ist im Gegensatz zu bereits erstellten Reienen rotiert
            if (_virtualHitElement.Element.Element is IHit2CornerElement)
            {
                // Corner elements use their own rotation in degrees and return early, so the
                // direction and on-head handling below never applies to them.
                Rotate(0, ((IHit2CornerElement)_virtualHitElement.Element.Element).Rotation.get_Value(Degree.DEG), 0);
                return;
            }
            //bei HIT8(grafisch gesehen auf dem Kopf gedreht) muss die x-Reihenfolge der Elemente umgekehrt werden
            if (m_isOnHead && _virtualHitElement.Direction == "x")
            {
                // Flipping 180° also reverses the direction along X, so X is subtracted to put the
                // element back over its start point.
                Rotate(0, 0, 180);
                Center.OffsetX -= _virtualHitElement.X;
            }
            //in Y-Richtung gerichtete Elemente müssen um 90° gedreht werden
            else if (_virtualHitElement.Direction == "y" || _edge == 2)
            {
                Rotate(0, 90, m_isOnHead ? 180 : 0);

            }
            //in -Y-Richtung gerichtete Elemente müssen um -90° gedreht werden
            else if (_virtualHitElement.Direction == "-y")
            {
                // The -90° turn likewise needs X subtracted to keep the element anchored at its
                // start point. Elements in direction "x" that are not on the head keep the
                // identity rotation.
                Rotate(0, -90, m_isOnHead ? 180 : 0);
                Center.OffsetX -= _virtualHitElement.X;

            }
        }

        #endregion

        protected internal override bool TestHit(System.Windows.Media.Media3D.RayMeshGeometry3DHitTestResult result)
        {
            // A hit counts only if it lands on the same Positions collection instance as the base
            // mesh. Hits on detail children such as bars or anchors are not matched.
            return result != null && m_hitMesh != null && result.MeshHit.Positions == m_hitMesh.Geometry.Positions;
        }

        /// <summary>
        /// Each element kind is checked with a separate if, not else-if, so any kind that matches
        /// adds its header and entries. Laying section and element number are shown 1-based.
        /// Utilisations are shown as percentages with one decimal, so 0.8534 becomes "85.3 %".
        /// </summary>
        protected internal override ToolTipInfo GetToolTipInfo()
        {
            var info = new ToolTipInfo();
            if (_virtualHitElement.Element is ISelectableHitElement<IHit2Element>)
            {
                var hitElement = (ISelectableHitElement<IHit2Element>)_virtualHitElement.Element;
                if (hitElement != null)
                {
                    var hit = hitElement.Element;
                    info.Header = _virtualHitElement.Element.Element.Type;
                    info.Entries.Add(new ToolTipEntry() { Name = Properties.Resources.LayingSection, Value = string.Format("{0}", _layingSectionIndex + 1) });
                    info.Entries.Add(new ToolTipEntry() { Name = Properties.Resources.HitElementNumber, Value = string.Format("{0}", _elementIndex + 1) });
                    info.Entries.Add(new ToolTipEntry() { Name = Properties.Resources.MainType, Value = string.Format("{0}", hit2Type) });
                    info.Entries.Add(new ToolTipEntry() { Name = Properties.Resources.EtaM, Value = string.Format("{0:F1} %", hit.utiliz_M * 100) });
                    info.Entries.Add(new ToolTipEntry() { Name = Properties.Resources.EtaV, Value = string.Format("{0:F1} %", hit.utiliz_V * 100) });
                }
            }
            if (_virtualHitElement.Element is ISelectableHitElement<IHTElement>)
            {
                var hitElement = (ISelectableHitElement<IHTElement>)_virtualHitElement.Element;
                if (hitElement != null)
                {
                    var hit = hitElement.Element;
                    info.Header = _virtualHitElement.Element.Element.Type;
                    info.Entries.Add(new ToolTipEntry() { Name = Properties.Resources.LayingSection, Value = string.Format("{0}", _layingSectionIndex + 1) });
                    info.Entries.Add(new ToolTipEntry() { Name = Properties.Resources.HitElementNumber, Value = string.Format("{0}", _elementIndex + 1) });
                    info.Entries.Add(new ToolTipEntry() { Name = Properties.Resources.MainType, Value = string.Format("{0}", hit2Type) });
                    info.Entries.Add(new ToolTipEntry() { Name = Properties.Resources.EtaM, Value = string.Format("{0:F1} %", hit.utiliz_M * 100) });
                    info.Entries.Add(new ToolTipEntry() { Name = Properties.Resources.EtaV, Value = string.Format("{0:F1} %", hit.utiliz_V * 100) });
                }
            }
            if (_virtualHitElement.Element is ISelectableHitElement<ITAElement>)
            {
                var hitElement = (ISelectableHitElement<ITAElement>)_virtualHitElement.Element;
                if (hitElement != null)
                {
                    var hit = hitElement.Element;
                    info.Header = _virtualHitElement.Element.Element.Type;
                    info.Entries.Add(new ToolTipEntry() { Name = Properties.Resources.LayingSection, Value = string.Format("{0}", _layingSectionIndex + 1) });
                    info.Entries.Add(new ToolTipEntry() { Name = Properties.Resources.HitElementNumber, Value = string.Format("{0}", _elementIndex + 1) });
                    info.Entries.Add(new ToolTipEntry() { Name = Properties.Resources.MainType, Value = string.Format("{0}", hit2Type) });
                    info.Entries.Add(new ToolTipEntry() { Name = Properties.Resources.EtaM, Value = string.Format("{0:F1} %", hit.utiliz_M * 100) });
                    info.Entries.Add(new ToolTipEntry() { Name = Properties.Resources.EtaV, Value = string.Format("{0:F1} %", hit.utiliz_V * 100) });
                }
            }
            if (_virtualHitElement.Element is ISelectableHitElement<IScElement>)
            {
                var hitElement = (ISelectableHitElement<IScElement>)_virtualHitElement.Element;
                if (hitElement != null)
                {
                    var hit = hitElement.Element;
                    info.Header = _virtualHitElement.Element.Element.Type;
                    info.Entries.Add(new ToolTipEntry() { Name = Properties.Resources.LayingSection, Value = string.Format("{0}", _layingSectionIndex + 1) });
                    info.Entries.Add(new ToolTipEntry() { Name = Properties.Resources.HitElementNumber, Value = string.Format("{0}", _elementIndex + 1) });
                    info.Entries.Add(new ToolTipEntry() { Name = Properties.Resources.MainType, Value = string.Format("{0}", hit2Type) });
                    info.Entries.Add(new ToolTipEntry() { Name = Properties.Resources.EtaM, Value = string.Format("{0:F1} %", hit.utiliz_M * 100) });
                    info.Entries.Add(new ToolTipEntry() { Name = Properties.Resources.EtaV, Value = string.Format("{0:F1} %", hit.utiliz_V * 100) });
                }
            }
            return info;
        }

        #region Helper-methods
        /// <summary>
        /// Returns the first item of type T in the graphic element's Items, or default(T) (null for
        /// the interfaces used here) when there is none. That is why every caller checks the result
        /// for null before using it.
        /// </summary>
        private T GetSpecificItem<T>(IGraphicElement element)
        {
            for (int i = 0; i <= element.Items.Count - 1; i++)
            {
                if (element.Items[i] is T)
                {
                    return (T)element.Items[i];
                }
            }
            return default(T);
        }

        [Obsolete]
        protected void OnMeshGeometryChanged(object sender, EventArgs args)
        {
            // Only re-applies the placement and rotation. It neither resizes the mesh nor
            // reassigns its geometry the way Refresh does.
            TransformElement();
        }

        #endregion Helper-methods
                

        [DebuggerStepThrough]
        private Size3D getSize(VirtualHITElement element)
        {
            // The mesh size is taken directly from the virtual element's X, Y and Z. These are the
            // same extents used for the cut-offs in CreateHITElement.
            return new Size3D(element.X, element.Y, element.Z);
        }
        /// <summary>
        /// Hit2 corner elements get the corner mesh. Other Hit2 elements and HT elements share the
        /// HIT2 mesh, and every other kind falls back to the base polystyrene mesh.
        /// </summary>
        private PolystyreneShapeHITMesh getMesh(VirtualHITElement element)
        {
            if (element.Element is ISelectableHitElement<IHit2Element>)
            {
                if (element.Element.Element is IHit2CornerElement)
                {
                    return new PolystyreneShapeHit2CornerMesh();
                }
                return new PolystyreneShapeHIT2Mesh();
            }            
            if (element.Element is ISelectableHitElement<IHTElement>)
            {
                return new PolystyreneShapeHIT2Mesh();
            }
            return new PolystyreneShapeHITMesh();
        }
    }

   
}
