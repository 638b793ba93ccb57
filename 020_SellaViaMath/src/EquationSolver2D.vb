''' <summary>
''' Solves the linear system  a1*X + b1*Y = c1,  a2*X + b2*Y = c2  by Cramer's rule.
''' </summary>
Public Class EquationSolver2D

    ''' <summary>
    ''' The three outcomes the constructor can set; X and Y are assigned only in the solved case and
    ''' otherwise keep their default of 0.
    ''' </summary>
    Public Enum SolutionState
        solved
        noSolution
        infiniteSolutions
    End Enum

    ''' <summary>
    ''' Absolute threshold below which the determinant and the two Cramer numerators count as zero;
    ''' it is not scaled to the size of the coefficients.
    ''' </summary>
    Private Const eps As Double = 0.000000000001

    Private m_Status As SolutionState
    Private m_X As Double
    Private m_Y As Double

    Public Sub New(ByVal a1 As Double, ByVal b1 As Double, ByVal c1 As Double,
                   ByVal a2 As Double, ByVal b2 As Double, ByVal c2 As Double)
        ' Example: X + Y = 3 and X - Y = 1 give d = -2, X = (3*-1 - 1*1) / -2 = 2 and Y = (1*1 -
        ' 1*3) / -2 = 1.
        Dim d As Double = a1 * b2 - a2 * b1
        If System.Math.Abs(d) > eps Then
            m_X = (c1 * b2 - c2 * b1) / d
            m_Y = (a1 * c2 - a2 * c1) / d
            m_Status = SolutionState.solved
        ElseIf System.Math.Abs(a1 * c2 - a2 * c1) <= eps AndAlso System.Math.Abs(c1 * b2 - c2 * b1) <= eps Then
            m_Status = SolutionState.infiniteSolutions
        Else
            m_Status = SolutionState.noSolution
        End If
    End Sub

    Public ReadOnly Property SolutionStatus() As SolutionState
        Get
            Return m_Status
        End Get
    End Property

    Public ReadOnly Property X() As Double
        Get
            Return m_X
        End Get
    End Property

    Public ReadOnly Property Y() As Double
        Get
            Return m_Y
        End Get
    End Property

End Class
