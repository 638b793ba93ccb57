namespace HIT.GraphicDataBase.PlugIn.DXFElementGraphic.Graphic
{
    partial class frmView
    {
        /// <summary>
        /// 設計工具所需的變數。
        /// </summary>
        private System.ComponentModel.IContainer components = null;
        internal System.Windows.Forms.ToolStrip ToolsToolStrip;
        internal System.Windows.Forms.ToolStripButton CompositeToolStripButton;

        /// <summary>
        /// 清除任何使用中的資源。
        /// </summary>
        /// <param name="disposing">如果應該處置 Managed 資源則為 true，否則為 false。</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        /// <summary>
        /// 此為設計工具支援所必須的方法 - 請勿使用程式碼編輯器修改
        /// 這個方法的內容。
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(frmView));
            this.ToolsToolStrip = new System.Windows.Forms.ToolStrip();
            this.CompositeToolStripButton = new System.Windows.Forms.ToolStripButton();
            this.ToolStripContainer1.ContentPanel.SuspendLayout();
            this.ToolStripContainer1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.ViewBox)).BeginInit();
            this.ToolsToolStrip.SuspendLayout();
            this.SuspendLayout();
            // 
            // ToolStripContainer1.ContentPanel
            // 
            this.ToolStripContainer1.ContentPanel.Size = new System.Drawing.Size(810, 511);
            // 
            // ViewBox
            // 
            this.ViewBox.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            // 
            // ToolsToolStrip
            // 
            this.ToolsToolStrip.Dock = System.Windows.Forms.DockStyle.None;
            this.ToolsToolStrip.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.CompositeToolStripButton});
            this.ToolsToolStrip.Location = new System.Drawing.Point(4, 0);
            this.ToolsToolStrip.Name = "ToolsToolStrip";
            this.ToolsToolStrip.Size = new System.Drawing.Size(66, 25);
            this.ToolsToolStrip.TabIndex = 8;
            this.ToolsToolStrip.Text = "ToolStrip1";
            this.ToolsToolStrip.Visible = false;
            // 
            // CompositeToolStripButton
            // 
            this.CompositeToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.CompositeToolStripButton.Image = ((System.Drawing.Image)(resources.GetObject("CompositeToolStripButton.Image")));
            this.CompositeToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.CompositeToolStripButton.Name = "CompositeToolStripButton";
            this.CompositeToolStripButton.Size = new System.Drawing.Size(23, 22);
            this.CompositeToolStripButton.Click += new System.EventHandler(this.OnCompositeToolStripButtonClicked);
            // 
            // frmView
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(810, 583);
            this.Name = "frmView";
            this.Text = "frmView";
            this.Load += new System.EventHandler(this.OnLoad);
            this.ToolStripContainer1.ContentPanel.ResumeLayout(false);
            this.ToolStripContainer1.ResumeLayout(false);
            this.ToolStripContainer1.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.ViewBox)).EndInit();
            this.ToolsToolStrip.ResumeLayout(false);
            this.ToolsToolStrip.PerformLayout();
            this.ResumeLayout(false);

        }

        #endregion
    }
}
