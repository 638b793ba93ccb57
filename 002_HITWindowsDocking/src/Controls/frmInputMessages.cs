using System.Windows.Forms;
using HIT.Contract;
using HIT.Services;

namespace HIT.Windows.Controls
{
    /// <summary>
    /// The validation panel: lists the validating controller's messages (status and text) and
    /// follows every change of its message list. Activating a message (double-click or Enter)
    /// hands it to the controller, whose managers select the page and focus its field.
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
                m_list.ItemActivate += (s, e) => m_controller.MessageHandling((IValidatingMessage)m_list.FocusedItem.Tag);
                fill();
            }
        }

        private void fill()
        {
            m_list.BeginUpdate();
            m_list.Items.Clear();
            foreach (var message in m_controller.MessageList)
                m_list.Items.Add(new ListViewItem(new[] { message.Status.ToString(), message.Text }) { Tag = message });
            m_list.EndUpdate();
        }
    }
}
