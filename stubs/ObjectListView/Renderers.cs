// Stand-in for ObjectListView (BrightIdeasSoftware): BaseRenderer, OLVListItem, OlvListViewHitTestInfo.
using System.Drawing;
using System.Windows.Forms;

namespace BrightIdeasSoftware
{
    /// <summary>A list view row of an object list (no member of its own is used).</summary>
    public class OLVListItem : ListViewItem
    {
    }

    /// <summary>What lies under a point of an object list (no member of its own is used).</summary>
    public class OlvListViewHitTestInfo
    {
    }

    /// <summary>
    /// Draws a row or a cell of an owner-drawn list view. A Render method that answers false leaves
    /// the drawing to the list view; the base class draws nothing itself.
    /// </summary>
    public class BaseRenderer
    {
        public virtual bool RenderItem(DrawListViewItemEventArgs e, Graphics g, Rectangle itemBounds, object rowObject)
        {
            return false;
        }

        public virtual bool RenderSubItem(DrawListViewSubItemEventArgs e, Graphics g, Rectangle cellBounds, object rowObject)
        {
            return false;
        }

        /// <summary>Draws what the renderer adds beyond the list view's own drawing; the base adds nothing.</summary>
        public virtual bool OptionalRender(Graphics g, Rectangle r)
        {
            return false;
        }

        public virtual void HitTest(OlvListViewHitTestInfo hti, int x, int y)
        {
        }

        /// <summary>The area an editor for the cell takes: the cell itself.</summary>
        public virtual Rectangle GetEditRectangle(Graphics g, Rectangle cellBounds, OLVListItem item, int subItemIndex, Size preferredSize)
        {
            return cellBounds;
        }
    }
}
