/*
 * Carries a database name and an existing condition to a background loader. IsEnabled and
 * CurrentItem read that condition each time they are accessed, so they are live values rather than
 * a snapshot. With no condition they return false and null.
 */
namespace HIT.GraphicDataBase.PlugIn.DXFElementGraphic.Filters
{
    public class FilterConditionLoadArgs
    {
        private readonly IFilterCondition m_sourceCondition;

        public FilterConditionLoadArgs(string database, IFilterCondition currentCondition)
        {
            Database = database;
            m_sourceCondition = currentCondition;
        }

        public string Database { get; private set; }

        public bool IsEnabled { get { return m_sourceCondition != null && m_sourceCondition.IsEnabled; } }

        public object CurrentItem
        {
            get
            {
                if (m_sourceCondition != null)
                    return m_sourceCondition.SelectedItem;
                return null;
            }
        }
    }
}
