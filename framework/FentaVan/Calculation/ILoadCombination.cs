using System.Collections.Generic;

namespace FentaVan.Calculation
{
    /// <summary>A combination of factored load cases, evaluated into its extreme values.</summary>
    public interface ILoadCombination
    {
        List<LoadCaseTerm> SubLoadCaseTerms { get; }

        LoadCaseTerm CreateNewLoadCaseTerm(int loadCase, ELoadCaseType type, double factor);

        /// <summary>
        /// Takes the value of load case n from matrix[firstRow + n - firstLoadCase, column].
        /// </summary>
        void SetReferenceLoadsFromMatrix(double[,] matrix, int firstRow, int firstLoadCase, int column);

        double Max { get; }

        double Min { get; }
    }
}
