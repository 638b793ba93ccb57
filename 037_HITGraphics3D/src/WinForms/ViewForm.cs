/*
 * Opens a Windows Forms window whose whole client area shows the WPF View3D control, hosted
 * through an ElementHost.
 */
using System.Windows.Forms.Integration;
using System.Windows.Forms;
using HIT.Graphics3D.Controls;

namespace HIT.Graphics3D.WinForms
{   
    /// <summary>
    /// 3Dビューを表示するフォーム
    /// </summary>
    public partial class ViewForm : Form
    {
        public ViewForm()
        {
            InitializeComponent();  

            //3Dビュー部品を作成する
            View3D view3D = new View3D();

            //3Dビュー部品をフォームに埋め込む
            ElementHost host = new ElementHost();
            // Fill docking makes the host follow the form's size.
            host.Dock = DockStyle.Fill;            
            host.Child = view3D;           
            this.Controls.Add(host);
        }
    }
}
