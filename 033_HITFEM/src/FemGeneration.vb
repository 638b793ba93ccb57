Imports System.Globalization
Imports SellaVia.Common
Imports SellaVia.FEM
Imports SellaVia.Measurement
Imports FentaVan.Extensions
Imports HIT.Project

''' <summary>
''' Base of the generators that build the FEM model of one position: the mesh (NetGen), the
''' bearings (BearGen), the load cases (LoadGen) and the combinations (CombiGen). The model lives
''' in the singletons FiniteElemente, HitFemModeling and FemBearingList.
''' </summary>
Public MustInherit Class FemGeneration
    Implements IFemGeneration

    ''' <summary>Mesh spacing target of the constraint lines, as 009's FemModeling uses it.</summary>
    Friend Const ElementLength As Double = 0.2

    Private ReadOnly _serviceContainer As IServiceProvider

    ''' <summary>The position being modelled: the model of the view controller when Init ran.</summary>
    Protected Pos As HitPosition
    ''' <summary>Width of the insulating joint between slab and bearing (80 mm for HP, 120 mm for SP).</summary>
    Protected IsoWidth As Linear
    ''' <summary>Loads and moments below this size count as zero.</summary>
    Protected Const NullTolerance As Double = 0.001
    ''' <summary>Nodes within this distance (m) of a bearing line or point belong to it.</summary>
    Protected Const DistanceTolerance As Double = 0.001
    ''' <summary>First node of the left and right bearing lines; 0 while none is known (the bearing generation sets them).</summary>
    Protected FEFirstNodeBearingLeft As Integer
    Protected FEFirstNodeBearingRight As Integer
    ''' <summary>The combination formulas are read by the formula parser, which takes "." as decimal point.</summary>
    Protected ReadOnly nf As NumberFormatInfo = CultureInfo.InvariantCulture.NumberFormat
    ''' <summary>Text and short text of the load-train cases.</summary>
    Protected ReadOnly _aliaPrefix As String = "Lastzug"
    Protected ReadOnly _loadgroup As String = "LT"

    Public Sub New(ByVal serviceContainer As IServiceProvider)
        _serviceContainer = serviceContainer
    End Sub

    Protected ReadOnly Property FEM As FiniteElemente
        Get
            Return FiniteElemente.GetInstance()
        End Get
    End Property

    Protected ReadOnly Property FemModeling As HitFemModeling
        Get
            Return HitFemModeling.GetInstance()
        End Get
    End Property

    ''' <summary>Takes the current position from the view controller.</summary>
    Public Overridable Sub Init() Implements IFemGeneration.Init
        Pos = DirectCast(_serviceContainer.GetService(Of IViewController)().Model, HitPosition)
        IsoWidth = Linear.Create(CInt(Pos.GeneralStatements.InsulatingWidth), Linear.mm)
    End Sub

    ''' <summary>
    ''' Empties the model (mesh, loads, bearings, constraint lines) and enters the slab's
    ''' material, its thickness h in cm. Every NetGen calls it before it lays out the mesh.
    ''' </summary>
    Public Overridable Sub Clear() Implements IFemGeneration.Clear
        FemModeling.Clear()
        FEM.SetNewMaterial(Pos.Geometry.GetComponentObject(Of hHitGeometry)().h(Linear.cm))
    End Sub

    Public Overridable Sub NetGen() Implements IFemGeneration.NetGen
    End Sub

    Public Overridable Sub BearGen() Implements IFemGeneration.BearGen
    End Sub

    Public Overridable Sub LoadGen() Implements IFemGeneration.LoadGen
    End Sub

    Public Overridable Sub CombiGen()
    End Sub

    ''' <summary>The combinations run up to maxLF, so it counts every case LoadGen made first.</summary>
    Private Sub CombiGenOfModel() Implements IFemGeneration.CombiGen
        FEM.SetMaxLoadCaseNumber()
        CombiGen()
    End Sub

    ''' <summary>True when value is not zero within NullTolerance.</summary>
    Protected Shared Function NotEquals0(ByVal value As Double) As Boolean
        Return System.Math.Abs(value) > NullTolerance
    End Function

    Protected Sub SetAreaLoad(ByVal LF As Integer, ByVal p As Double, ByVal Text As String, ByVal ShortText As String)
        FemModeling.SetAreaLoad(LF, p, Text, ShortText)
    End Sub

    Protected Sub SetPartAreaLoad(ByVal LF As Integer, ByVal p As Double, ByVal xA As Double, ByVal yA As Double, ByVal xE As Double, ByVal yE As Double, ByVal Text As String, ByVal ShortText As String)
        FemModeling.SetPartAreaLoad(LF, p, xA, yA, xE, yE, Text, ShortText)
    End Sub

    Protected Sub SetLAreaLoad(ByVal LF As Integer, ByVal p As Double, ByVal Text As String, Optional ByVal ShortText As String = "")
        FemModeling.SetLAreaLoad(LF, p, Text, ShortText)
    End Sub

    Protected Sub SetLineLoad(ByVal LF As Byte, ByVal p As Double, ByVal mtx As Double, ByVal mty As Double, ByVal Lage As FemModeling.eLineLoadSide, ByVal IsOptional As Boolean, ByVal K1 As Integer, ByVal K2 As Integer, ByVal NoteStep As Integer, ByVal Text As String, ByVal ShortText As String)
        FemModeling.SetLineLoad(LF, p, mtx, mty, Lage, IsOptional, K1, K2, NoteStep, Text, ShortText)
    End Sub

    Protected Sub SetFreeLineLoad(ByVal LF As Integer, ByVal Direction As String, ByVal X As Double, ByVal Y As Double, ByVal l As Double, ByVal q As Double, ByVal IsOptional As Boolean, ByVal Text As String, ByVal ShortText As String)
        FemModeling.SetFreeLineLoad(LF, Direction, X, Y, l, q, IsOptional, Text, ShortText)
    End Sub

End Class

''' <summary>
''' Marks a generator class with the geometry case and the design codes (comma separated, as
''' GeneralStatements.DesignCode spells them) it models. Range orders the generators.
''' </summary>
<AttributeUsage(AttributeTargets.Class, Inherited:=False)>
Public Class FemGenerationAttribute
    Inherits Attribute

    Public ReadOnly Property Range As Integer
    Public ReadOnly Property GeometryCase As String
    Public ReadOnly Property DesignCodes As String

    Public Sub New(ByVal rang As Integer, ByVal geometryCase As String, ByVal designCodes As String)
        Me.Range = rang
        Me.GeometryCase = geometryCase
        Me.DesignCodes = designCodes
    End Sub
End Class

''' <summary>
''' One segment of the mesh along X or Y, from x0 to xE, cut into n elements of length FELen no
''' longer than FemGeneration.ElementLength. A segment of zero length has no element.
''' </summary>
Public Class ConstraintLine

    ''' <summary>delta: the value is the length from x0; absolute: the value is the end coordinate.</summary>
    Public Enum ValueType
        delta
        absolute
    End Enum

    Public ReadOnly Property x0 As Double
    Public ReadOnly Property xE As Double
    Public ReadOnly Property n As Integer
    Public ReadOnly Property FELen As Double

    Public Sub New(ByVal x0 As Double, ByVal value As Double, ByVal type As ValueType)
        Me.x0 = x0
        Me.xE = If(type = ValueType.delta, x0 + value, value)
        ' The tolerance keeps a length of exactly k element lengths at k elements.
        Me.n = CInt(System.Math.Ceiling((xE - x0) / FemGeneration.ElementLength - 0.000001))
        Me.FELen = If(n > 0, (xE - x0) / n, 0.0)
    End Sub
End Class

''' <summary>The constraint lines of the mesh in X and in Y, each list in increasing coordinate.</summary>
Public Class ConstraintLineList
    Public ReadOnly Property LineListX As New List(Of ConstraintLine)
    Public ReadOnly Property LineListY As New List(Of ConstraintLine)

    Public Sub Clear()
        LineListX.Clear()
        LineListY.Clear()
    End Sub
End Class
