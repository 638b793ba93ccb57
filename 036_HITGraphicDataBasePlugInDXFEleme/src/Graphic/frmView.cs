using System;
using System.Windows.Forms;
using FentaVan.Extensions;
using SellaVia;
using SellaVia.Common;
using SellaVia.ViewGraphic;

namespace HIT.GraphicDataBase.PlugIn.DXFElementGraphic.Graphic
{
    /// <summary>Graphic view form.</summary>
    public partial class frmView : frmViewEdit2D
    {
        /// <summary>
        /// The composite view is created only on the first button click and then reused for every
        /// later click.
        /// </summary>
        readonly Lazy<CompositeView> m_compositeView = new Lazy<CompositeView>(); 

        /// <summary>Constructor</summary>
        public frmView()
        {
            InitializeComponent();  
        }

        /// <summary>Constructor</summary>
        /// <exception cref="ArgumentNullException">
        ///   <paramref name="picture" /> は <see langword="null" /> です。
        /// </exception>
        public frmView(vp_Picture picture)
            : this()
        {
            // Assigning the picture before wiring the context menu means a null picture throws
            // here, before any handler is attached.
            Picture = picture.ThrowIfNull("picture");

            // Context menu provider will find the correct name to save for us.
            picture.ContextMenuProvider.GetFileName = GetFileName;

            StatusStrip1.Visible = false;
        }

        /// <summary>Gets or sets the graphic name.</summary>
        public string GraphicName { get; set; }

        /// <summary>Gets the name of the file to save.</summary>
        protected override string GetFileName()
        {
            return string.IsNullOrWhiteSpace(GraphicName) ? "Position" : GraphicName;
        }

        /// <summary>
        /// The designer adds the tool strip to the form itself; here it is moved into the top
        /// panel, placed right of the right-most strip and level with the lowest top edge.
        /// </summary>
        private void OnLoad(object sender, System.EventArgs e)
        {
            // 放到 ToolStripContainer 裡面
            Controls.Remove(ToolsToolStrip);

            var location = new System.Drawing.Point(0, 0);

            // 重畫位置
            foreach (Control control in ToolStripContainer1.TopToolStripPanel.Controls)
            {
                if (control is ToolStrip)
                {
                    // Example: strips at Left 0 Width 100 and Left 100 Width 80 place the new
                    // strip at X 180.
                    if (control.Left + control.Width > location.X) location.X = control.Left + control.Width;
                    if (control.Top > location.Y) location.Y = control.Top;
                }
            }
            ToolsToolStrip.Location = location;
            ToolStripContainer1.TopToolStripPanel.Controls.Add(ToolsToolStrip);
        }

        private void OnCompositeToolStripButtonClicked(object sender, System.EventArgs e)
        {
            // The cast throws if this picture does not implement the composite interface.
            m_compositeView.Value.PictureSource = (IComposite<vp_ViewBase>)Picture;
            m_compositeView.Value.Activate();
        }
    }
}
