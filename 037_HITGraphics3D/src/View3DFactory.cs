/*
 * Supplies the WinForms control that hosts the 3D view: each factory creates one ViewForm and
 * hands it out through MainControl.
 */
using System.Windows.Forms;
using HIT.Contract;
using HIT.Graphics3D.WinForms;



namespace HIT.Graphics3D
{
    /// <summary>
    /// IViewArea的派生类.
    /// </summary>
    public class View3DFactory : IViewArea
    {
        #region 私有字段
        /// <summary>
        /// 窗体.
        /// </summary>
        private Form _GraphicWindow;
        #endregion

        #region 构造函数
        public View3DFactory()
        {
            _GraphicWindow = new ViewForm();
        }
        #endregion

        #region 属性
        /// <summary>
        /// 窗体.
        /// </summary>
        public Control MainControl
        {
            // Returns the same form on every call.
            get { return _GraphicWindow; }
        }
        #endregion
    }
}
