using System.Windows.Forms;
using HIT.Contract;
using HIT.Services;

namespace HIT.Windows.Controls
{
    /// <summary>
    /// The validation panel: lists the validating controller's messages (status and text) and
    /// follows every change of its message list.
    /// </summary>
    internal class frmInputMessages : Form
    {
        private readonly ListView m_list = new ListView { Dock = DockStyle.Fill, View = View.Details, FullRowSelect = true };

        private readonly IValidatingController m_controller;

        public frmInputMessages()
        {
            Text = "Validation";
            m_list.Columns.Add("Status", 100);
            m_list.Columns.Add("Message", 600);
            Controls.Add(m_list);

            m_controller = ApplicationServices.getSingletonService<IValidatingController>();
            if (m_controller != null)
            {
                m_controller.MessageListChanged += (s, e) => fill();
                fill();
            }
        }

        private void fill()
        {
            m_list.BeginUpdate();
            m_list.Items.Clear();
            foreach (var message in m_controller.MessageList)
                m_list.Items.Add(new ListViewItem(new[] { message.Status.ToString(), message.Text }));
            m_list.EndUpdate();
        }
    }
}
