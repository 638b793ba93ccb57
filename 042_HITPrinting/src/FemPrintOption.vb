' Print options for FEM output: seven section flags, all switched on when created, plus the
' settings inherited from the base class. Clone builds a new instance and AdjustValues overwrites
' this one in place, and both carry over the same ten values.
Imports HIT.Contract

Public Class FemPrintOption
    Inherits AbstractPrintOptions
    Implements IFemPrintOption

    ''' <summary>
    ''' Every section starts enabled; by this point the base constructor has already filled Address
    ''' from the settings.
    ''' </summary>
    Public Sub New()
        LineLoads = True
        PointLoads = True
        Moments = True
        ShearForces = True
        LoadCases = True
        LoadCaseCombinations = True
        ExtremeValues = True
    End Sub

#Region "IFemPrintOption Interface"
    Public Property LineLoads As Boolean Implements IFemPrintOption.LineLoads
    Public Property PointLoads As Boolean Implements IFemPrintOption.PointLoads
    Public Property Moments As Boolean Implements IFemPrintOption.Moments
    Public Property ShearForces As Boolean Implements IFemPrintOption.ShearForces
    Public Property LoadCases As Boolean Implements IFemPrintOption.LoadCases
    Public Property LoadCaseCombinations As Boolean Implements IFemPrintOption.LoadCaseCombinations
    Public Property ExtremeValues As Boolean Implements IFemPrintOption.ExtremeValues

    ''' <summary>
    ''' Address is not copied here, because the new object's base constructor reads it again from
    ''' the settings. The side-notation object is shared by reference with the source, not
    ''' duplicated.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Return New FemPrintOption With {
            .LineLoads = Me.LineLoads,
            .PointLoads = Me.PointLoads,
            .Moments = Me.Moments,
            .ShearForces = Me.ShearForces,
            .LoadCases = Me.LoadCases,
            .LoadCaseCombinations = Me.LoadCaseCombinations,
            .ExtremeValues = Me.ExtremeValues,
            .ColorBlackWhite = Me.ColorBlackWhite,
            .OptimizedForFax = Me.OptimizedForFax,
            .PrintSideNotation = Me.PrintSideNotation
        }
    End Function

    ''' <summary>
    ''' Copies every flag and shared setting except Address from values into this instance, so
    ''' values must not be Nothing.
    ''' </summary>
    Public Sub AdjustValues(values As IFemPrintOption) _
        Implements IFemPrintOption.AdjustValues

        Me.LineLoads = values.LineLoads
        Me.PointLoads = values.PointLoads
        Me.Moments = values.Moments
        Me.ShearForces = values.ShearForces
        Me.LoadCases = values.LoadCases
        Me.LoadCaseCombinations = values.LoadCaseCombinations
        Me.ExtremeValues = values.ExtremeValues
        Me.ColorBlackWhite = values.ColorBlackWhite
        Me.OptimizedForFax = values.OptimizedForFax
        Me.PrintSideNotation = values.PrintSideNotation

    End Sub

#End Region
End Class
