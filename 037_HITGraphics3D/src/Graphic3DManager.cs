/*
 * Builds and maintains the 3D scene for a calculation position. The constructor looks up the view
 * controller, calculation, selection and options services, attaches itself to the controller, and
 * creates the balcony slab, wall and HIT element visuals, whose colours follow the 3D options
 * through one-way bindings. Model property changes arrive through ModelPropertyChanged and refresh
 * the balcony and wall. Finished or cleared calculations refresh the HIT element list, and
 * selection changes refresh a single element. The current position is held in a static field, so
 * GetHITElementDepth reads whichever model an instance last stored.
 */
using System;
using System.Windows;
using System.Windows.Media.Media3D;
using System.ComponentModel;
using SellaVia.Common;
using HIT.Project;
using HIT.Services;
using HIT.Contract;
using SellaVia.Services;
using SellaVia.Log;
using System.Collections.Generic;
using System.Windows.Media;
using Hardcodet.Util.Dependencies;

namespace HIT.Graphics3D
{
    /// <summary>
    /// 3D视图管理者
    /// </summary>
    internal class Graphic3DManager : IView
    {
        #region 私有字段
        /// <summary>
        /// 控制器
        /// </summary>
        private IViewController _viewController;
        /// <summary>
        /// 计算服务
        /// </summary>
        private ICalculation _calculationService;
        /// <summary>
        /// 选项服务
        /// </summary>
        private IOptionsService _optionsService;
        /// <summary>
        /// 计算书数据源.
        /// </summary>
        private static HitPosition _position;
        /// <summary>
        /// 选择服务
        /// </summary>
        private IHitSelection _hitSelection;
        /// <summary>
        /// 所有可视元素
        /// </summary>
        private List<VisualElementBase> _visualElements;
        /// <summary>
        /// 可视化阳台
        /// </summary>
        private VisualBalcony _visualBalcony;
        /// <summary>
        /// 可视化墙体
        /// </summary>
        private VisualWall m_visualWall;
        /// <summary>
        /// 可视化HIT元素
        /// </summary>
        private VisualHITElementList _visualHITElements;
        #endregion
        /// <summary>
        /// 绑定
        /// </summary>
        private readonly List<LambdaBinding> m_bindings;
        #region 事件
        /// <summary>
        /// 可视化元素列表发生改变
        /// </summary>
        public event EventHandler VisualElementsChanged;
        #endregion
        #region 构造函数
        /// <summary>
        /// Service lookup, event wiring and visual creation all happen here, so the manager is
        /// complete when construction ends; the visual list is filled last and holds three entries.
        /// </summary>
        public Graphic3DManager()
        {
            this.m_bindings = new List<LambdaBinding>();
            // The controller is optional: when the lookup yields null, the manager is not attached
            // and the static position keeps its previous value, which may be null.
            _viewController = ApplicationServices.getSingletonService<IViewController>();
            if (_viewController != null)
            {
                _viewController.Attach(this);
                // Stores the controller's model as the shared position; the direct cast throws
                // InvalidCastException if the model is not a HitPosition.
                _position = (HitPosition)_viewController.Model;
            }

            _calculationService = ApplicationServices.getSingletonService<ICalculation>();
            // A finished calculation and a clear both lead to a full refresh of the HIT element
            // visuals, in the two handlers at the end of the class.
            _calculationService.Calculated += new EventHandler(_calculationService_Calculated);
            _calculationService.Cleared += new EventHandler(_calculationService_Cleared);

            _hitSelection = ApplicationServices.getSingletonService<IHitSelection>();
            // Selection changes carry the laying section and element indices that the handler uses
            // for a targeted refresh.
            _hitSelection.ElementChanged += new IHitSelection.ElementChangedEventHandler(_hitSelection_ElementChanged);

            // Must be fetched before the visuals below, whose initial materials and bindings read
            // the colour options from it.
            _optionsService = ApplicationServices.getSingletonService<IOptionsService>();

            _visualBalcony = new VisualBalcony();
            // Sets the material from the current slab colour; the binding registered next keeps
            // Material in step with the option, turning each Color into a new DiffuseMaterial.
            _visualBalcony.Balcony.Material = new DiffuseMaterial(new SolidColorBrush(this._optionsService.Options3D.SlabColorOption.Value));
            // Bindings are stored in m_bindings, which keeps them referenced for as long as the
            // manager exists.
            this.m_bindings.Add(LambdaBinding.BindOneWay(() => this._optionsService.Options3D.SlabColorOption.Value, () => this._visualBalcony.Balcony.Material, (Color color) => new DiffuseMaterial(new SolidColorBrush(color))));
            // Back faces get their own material, so the slab shows the same colour when seen from
            // behind.
            _visualBalcony.Balcony.BackMaterial =new DiffuseMaterial(new SolidColorBrush(this._optionsService.Options3D.SlabColorOption.Value));
            this.m_bindings.Add(LambdaBinding.BindOneWay(() => this._optionsService.Options3D.SlabColorOption.Value, () => this._visualBalcony.Balcony.BackMaterial, (Color color) => new DiffuseMaterial(new SolidColorBrush(color))));

            // The wall receives the controller, which may be null here, and uses the interior slab
            // colour instead of the balcony's slab colour.
            m_visualWall = new VisualWall(_viewController);
            m_visualWall.Wall.Material = new DiffuseMaterial(new SolidColorBrush(this._optionsService.Options3D.InteriorSlabColorOption.Value));
            this.m_bindings.Add(LambdaBinding.BindOneWay(() => this._optionsService.Options3D.InteriorSlabColorOption.Value, () => this.m_visualWall.Wall.Material, (Color color) => new DiffuseMaterial(new SolidColorBrush(color))));
            m_visualWall.Wall.BackMaterial = new DiffuseMaterial(new SolidColorBrush(this._optionsService.Options3D.InteriorSlabColorOption.Value));
            this.m_bindings.Add(LambdaBinding.BindOneWay(() => this._optionsService.Options3D.InteriorSlabColorOption.Value, () => this.m_visualWall.Wall.BackMaterial, (Color color) => new DiffuseMaterial(new SolidColorBrush(color))));

            _visualHITElements = new VisualHITElementList();

            // The order of this list is the order used by RotateElements and TestHit: HIT
            // elements, balcony, wall.
            _visualElements = new List<VisualElementBase>();
            _visualElements.Add(_visualHITElements);
            _visualElements.Add(_visualBalcony);
            _visualElements.Add(m_visualWall);
        }
        #endregion

        #region 属性
        /// <summary>
        /// 所有可视元素
        /// </summary>
        public List<VisualElementBase> VisualElements
        {
            // Returns the live list, not a copy, so callers see and can alter the same visuals
            // that the manager rotates and hit-tests.
            get { return _visualElements; }
        }
        #endregion
        #region 方法

        /// <summary>
        /// 返回计算书的HIT块元深度.
        /// </summary>
        /// <returns></returns>
        public static double GetHITElementDepth()
        {
            // Without a position the default depth of 0.08 is returned.
            if (_position != null)
            {
                // Only these exact design code strings qualify; string == is an ordinal,
                // case-sensitive comparison, so any other spelling falls through to the default.
                if ((_position.GeneralStatements.DesignCode == "DIN 1045-1 HIT2") ||
                (_position.GeneralStatements.DesignCode == "SIA 262 HIT2") ||
                (_position.GeneralStatements.DesignCode == "CZ HIT2") ||
                (_position.GeneralStatements.DesignCode == "CZ EC2 HIT2") ||
                (_position.GeneralStatements.DesignCode == "EC2 CZ HIT2") ||
                (_position.GeneralStatements.DesignCode == "BS HIT2") ||
                 (_position.GeneralStatements.DesignCode == "PL HIT2") ||
                 (_position.GeneralStatements.DesignCode == "A HIT2") ||
                (_position.GeneralStatements.DesignCode == "NL HIT2") ||
                (_position.GeneralStatements.DesignCode == "SWE HIT2") ||
                (_position.GeneralStatements.DesignCode == "SWE EC2 HIT2") ||
                (_position.GeneralStatements.DesignCode == "ETA HIT2") ||
                (_position.GeneralStatements.DesignCode == "US HIT2") ||
                (_position.GeneralStatements.DesignCode == "BEL HIT2"))
                {
                    // Worked example: design code "DIN 1045-1 HIT2" with insulating width SP gives
                    // 0.12; the same code with any other width, or a code outside the list, gives
                    // 0.08.
                    if (_position.GeneralStatements.InsulatingWidth == EInsulatingWidth.SP)
                    { return 0.12; }
                }
            }
            return 0.08;
        }


        /// <summary>
        /// 设定隔墙的透明度.
        /// </summary>
        /// <param name="percent">透明百分比</param>
        public void SetTransparency(int percent)
        {
            // Only the wall and balcony take the value; the HIT element visuals keep their
            // appearance, and percent is passed on without a range check.
            m_visualWall.Transparency = percent;
            _visualBalcony.Transparency = percent;
        }

        /// <summary>
        /// 绕XYZ旋转
        /// </summary>
        /// <param name="x">绕X轴的旋转角度</param>
        /// <param name="y">绕Y轴的旋转角度</param>
        /// <param name="z">绕Z轴的旋转角度</param>
        public void RotateElements(double x, double y, double z)
        {
            // Each visual receives the same three angles, in list order.
            foreach (var element in _visualElements)
            {
                element.Rotate(x, y, z);
            }
        }

        /// <summary>
        /// 可视化列表发生变化
        /// </summary>
        private void OnVisualElementsChanged()
        {
            // Raises the event only when a handler is registered; with none attached the call does
            // nothing.
            if (VisualElementsChanged != null)
            {
                VisualElementsChanged(this, EventArgs.Empty);
            }
        }

        /// <summary>
        /// 点击测试
        /// </summary>
        /// <param name="result">测试结果</param>
        /// <param name="toolTipInfo">出入的内容。若是找到的话，返回包含HIT Element的文本提示</param>
        /// <returns>true-找到可点击对象;false-未找到可点击对象</returns>
        public bool TestHit(System.Windows.Media.HitTestResult result, out ToolTipInfo toolTipInfo)
        {
            bool found = false;
            toolTipInfo = null;
            // Only ray hits against a mesh geometry can match a visual; any other hit result
            // leaves toolTipInfo null and returns false.
            RayHitTestResult rayResult = result as RayHitTestResult;
            if (rayResult != null)
            {
                RayMeshGeometry3DHitTestResult rayMeshResult = rayResult as RayMeshGeometry3DHitTestResult;
                if (rayMeshResult != null)
                {
                    // The loop does not stop at the first match, so every visual is tested and the
                    // tooltip comes from the last one that reports a hit; a hit reported by both
                    // balcony and wall yields the wall's tooltip.
                    foreach (var element in _visualElements)
                    {
                        if (element.TestHit(rayMeshResult))
                        {
                            toolTipInfo = element.GetToolTipInfo();
                            found = true;
                        }
                    }
                }
            }
            return found;
        }
        #region 视角属性
        /// <summary>
        /// Reacts to model property notifications by name and refreshes only the visuals whose
        /// geometry depends on that property; names not listed here are ignored.
        /// </summary>
        public void ModelPropertyChanged(object sender, PropertyChangedEventArgs e)
        {
            try
            {
                switch (e.PropertyName)
                {
                    // The shared position is replaced first, so anything that reads it during the
                    // refresh, GetHITElementDepth included, sees the new model.
                    case "IModel":
                        _position = (HitPosition)_viewController.Model;
                        _visualBalcony.Refresh();
                        m_visualWall.Refresh();
                        break;
                    // Geometry case, slab dimension and point support properties all refresh both
                    // the balcony and the wall.
                    case "Geomentry.GeometryCase":
                        _visualBalcony.Refresh();
                        m_visualWall.Refresh();
                        break;
                    case "hHitGeometry.h":
                    case "hHitGeometry.hHit":
                        _visualBalcony.Refresh();
                        m_visualWall.Refresh();
                        break;
                    case "Case2SlabGeometrie.B":
                    case "Case6SlabGeometrie.B":
                    case "Case3SlabGeometrie.B":
                    case "Case4SlabGeometrie.B":
                    case "Case5SlabGeometrie.B":
                        _visualBalcony.Refresh();
                        m_visualWall.Refresh();
                        break;
                    case "Case2SlabGeometrie.L":
                    case "Case6SlabGeometrie.L":
                        _visualBalcony.Refresh();
                        m_visualWall.Refresh();
                        break;
                    case "Case3SlabGeometrie.L":
                    case "Case4SlabGeometrie.L":
                    case "Case5SlabGeometrie.L":
                        _visualBalcony.Refresh();
                        m_visualWall.Refresh();
                        break;
                    case "Case6SlabGeometrie.LSt":
                        _visualBalcony.Refresh();
                        m_visualWall.Refresh();
                        break;

                    case "Case5SlabGeometrie.Lkx":
                    case "Case5SlabGeometrie.Lky":
                        _visualBalcony.Refresh();
                        m_visualWall.Refresh();
                        break;
                    case "HitBearingCase6.PointSupport":
                    case "HitBearingCase4.CornerPointSupport":
                    case "HitBearingCase5.CornerPointSupport":
                    case "HitBearingCase5.LeftPointSupport":
                    case "HitBearingCase5.RightPointSupport":
                        _visualBalcony.Refresh();
                        m_visualWall.Refresh();
                        break;

                    // Insulating width is one of the two inputs of GetHITElementDepth, alongside
                    // the design code, and it also refreshes both visuals.
                    case "GeneralStatements.InsulatingWidth":
                        _visualBalcony.Refresh();
                        m_visualWall.Refresh();
                        break;
                    // Height offset, bearing piece and bearing part properties affect only the
                    // wall, so the balcony is left unchanged.
                    case "HeightOffsetParallelToX.OffsetType":
                    case "HeightOffsetParallelToY.OffsetType":
                    case "HeightOffsetParallelToX.Width":
                    case "HeightOffsetParallelToY.Width":
                        m_visualWall.Refresh();
                        break;

                    case "HitBearingCase2.Piece":
                    case "HitBearingCase3.Piece":
                    case "HitBearingCase4.Piece":
                    case "HitBearingCase5.Piece":
                    case "HitBearingCase6.Piece":
                        m_visualWall.Refresh();
                        break;

                    // Additions to the bearing part list are the only list change handled in this
                    // switch.
                    case "BearingPartList.Add":
                        m_visualWall.Refresh();
                        break;

                    case "BearingPart.l":
                        m_visualWall.Refresh();
                        break;

                    case "BearingPart.x0":
                        m_visualWall.Refresh();
                        break;

                    case "BearingPart.HeightOffsetType":
                        m_visualWall.Refresh();
                        break;

                    case "BearingPart.HeightOffsetWidth":
                        m_visualWall.Refresh();
                        break;

                }

            }
            catch (Exception ex)
            {
                // Any exception from a refresh is logged together with the model's data XML
                // instead of being rethrown, so a failing notification does not reach the caller.
                IDataElementService service = ApplicationServices.getSingletonService<IDataElementService>();
                LogWriter.Write(ELogType.Error, ex, service.Root.GetDataXML((HitPosition)_viewController.Model));
            }
        }
        #endregion
        #endregion
        #region 事件处理
        /// <summary>
        ///计算完成 计算完成事件处理函数.
        /// </summary>
        /// <param name="sender">事件发起人</param>
        /// <param name="e">参数</param>
        private void _calculationService_Calculated(object sender, EventArgs e)
        {
            // Rebuilds the whole HIT element list after a calculation; the null check covers an
            // event that arrives before the constructor creates the list, since the subscription
            // is made earlier.
            if (_visualHITElements != null)
            {
                _visualHITElements.Refresh();
            }
        }
        /// <summary>
        /// 参数遭清除
        /// </summary>
        /// <param name="sender">发起人</param>
        /// <param name="e">参数</param>
        private void _calculationService_Cleared(object sender, EventArgs e)
        {
            // A clear triggers the same full refresh as a finished calculation.
            if(_visualHITElements!=null)
            {
                _visualHITElements.Refresh();
            }
        }

        /// <summary>
        /// 选择HIT块元发生改变.
        /// </summary>
        /// <param name="sender">事件发起人</param>
        /// <param name="e">参数</param>
        private void _hitSelection_ElementChanged(object sender, ElementChangedEventArg e)
        {
            if (_visualHITElements != null)
            {
                // Only the selected element is refreshed, addressed by the laying section index
                // and element index taken from the event arguments.
                _visualHITElements.Refresh(e.LayingSectionIndex, e.ElementIndex);
            }
        }
        #endregion
    }
}
