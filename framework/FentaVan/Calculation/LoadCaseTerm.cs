namespace FentaVan.Calculation
{
    /// <summary>One load case of a combination with its kind and factor.</summary>
    public class LoadCaseTerm
    {
        public LoadCaseTerm(int loadCase, ELoadCaseType type, double factor)
        {
            LoadCase = loadCase;
            Type = type;
            Factor = factor;
        }

        public int LoadCase { get; }

        public ELoadCaseType Type { get; }

        public double Factor { get; }
    }
}
