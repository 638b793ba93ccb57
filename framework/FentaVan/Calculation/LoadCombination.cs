/*
 * Evaluates a combination against one column of a result matrix: SetReferenceLoadsFromMatrix fixes
 * the column and the row offset, terms go into SubLoadCaseTerms, and each read of Max or Min sums
 * the factored values anew, kind by kind.
 */
using System;
using System.Collections.Generic;
using System.Linq;

namespace FentaVan.Calculation
{
    /// <summary>
    /// Sums its terms for one result value: permanent terms always, variable terms where they
    /// raise the maximum (lower the minimum), and of each kind of exclusive terms the worst one.
    /// </summary>
    public class LoadCombination : ILoadCombination
    {
        private double[,] _matrix;
        private int _firstRow;
        private int _firstLoadCase;
        private int _column;

        public List<LoadCaseTerm> SubLoadCaseTerms { get; } = new List<LoadCaseTerm>();

        /// <summary>
        /// Builds the term only; it counts once the caller adds it to SubLoadCaseTerms.
        /// </summary>
        public LoadCaseTerm CreateNewLoadCaseTerm(int loadCase, ELoadCaseType type, double factor)
        {
            return new LoadCaseTerm(loadCase, type, factor);
        }

        public void SetReferenceLoadsFromMatrix(double[,] matrix, int firstRow, int firstLoadCase, int column)
        {
            _matrix = matrix;
            _firstRow = firstRow;
            _firstLoadCase = firstLoadCase;
            _column = column;
        }

        public double Max => Extreme(Math.Max);

        public double Min => Extreme(Math.Min);

        private double Extreme(Func<double, double, double> worse)
        {
            double sum = 0.0;
            foreach (var kind in SubLoadCaseTerms.GroupBy(t => t.Type))
            {
                // Load case n sits in row firstRow + n - firstLoadCase: with firstRow 10 and
                // firstLoadCase 1, case 3 reads row 12.
                var values = kind.Select(t => t.Factor * _matrix[_firstRow + t.LoadCase - _firstLoadCase, _column]);
                // Exclusive values 4, -1 and 2 add 4 to Max and -1 to Min, and nothing when all
                // lie on the other side of zero; variable values 3 and -2 add 3 to Max and -2 to
                // Min.
                if (IsPermanent(kind.Key))
                    sum += values.Sum();
                else if (IsExclusive(kind.Key))
                    sum += values.Aggregate(0.0, worse);
                else
                    sum += values.Sum(v => worse(0.0, v));
            }
            return sum;
        }

        /// <summary>
        /// Normal through Anything count as permanent by their position in the enum, so reordering
        /// the enum changes the results.
        /// </summary>
        private static bool IsPermanent(ELoadCaseType type)
        {
            return type == ELoadCaseType.Permanent || (type >= ELoadCaseType.Normal && type <= ELoadCaseType.Anything);
        }

        private static bool IsExclusive(ELoadCaseType type)
        {
            return type >= ELoadCaseType.TransientEX;
        }
    }
}
