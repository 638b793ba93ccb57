Imports SellaVia.Measurement
Imports HIT.Contract
Imports HIT.Project

''' <summary>
''' Input bundle for HIT2 selection. Only StaticForces (through set_StaticForces) and
''' WishElementHIT2Typs can change after construction.
''' </summary>
Public Class HIT2DataArguments
    Implements IHIT2DataArguments

    ''' <summary>
    ''' This overload sets no static forces, so StaticForces stays Nothing unless
    ''' set_StaticForces is used.
    ''' </summary>
    Public Sub New(h As Double, length As Double, InsulatingWidth As EInsulatingWidth, loadFactor As Double, bearingProperties As IBearingProperties, maximumUtilization As Double, direction As String, isCorner As Boolean)
        _h = h
        _length = length
        ' nomC and cv both take the bearing's nomC. A Nothing bearingProperties throws
        ' NullReferenceException here.
        _nomC = bearingProperties.nomC
        _cv = bearingProperties.nomC
        _InsulatingWidth = InsulatingWidth
        _BearingProperties = bearingProperties
        _MaximumUtilization = maximumUtilization
        _Direction = direction
        _IsCorner = isCorner
        _LoadFactor = loadFactor
    End Sub

    ''' <summary>
    ''' Public Class HIT2DataArguments.
    ''' </summary>
    ''' <param name="h">the hight.</param>
    ''' <param name="length">the length.</param>
    ''' <param name="InsulatingWidth">InsulatingWidth</param>
    ''' <param name="maxM">Extremwert maximales Moment.</param>
    ''' <param name="assV_maxM">die Zugeordnete Querkraft zum Extremwert des Momentens.</param>
    ''' <param name="minM">Extremwert minimale Moment.</param>
    ''' <param name="assV_minM">die Zugeordnete Querkraft zum Extremwert des Momentens(minimales Moment).</param>
    ''' <param name="maxV">Extremwert maximale Querkraft.</param>
    ''' <param name="assM_maxV">Extremwert maximales Moment zur Querkraft.</param>
    ''' <param name="minV">Extremwert minimales Moment.</param>
    ''' <param name="assM_minV">Extremwert minimale Querkraft zum Moment.</param>
    ''' <param name="loadFactor"></param>
    ''' <param name="bearingProperties">die Eigenschaften des Lagers.</param>
    Public Sub New(h As Double, length As Double, InsulatingWidth As EInsulatingWidth, maxM As Double, assV_maxM As Double, minM As Double, _
                   assV_minM As Double, maxV As Double, assM_maxV As Double, minV As Double, assM_minV As Double, loadFactor As Double, bearingProperties As IBearingProperties, maximumUtilization As Double, direction As String, isCorner As Boolean)
        _h = h
        _length = length
        ' As in the short overload, cv defaults to nomC. The overload taking cv overwrites it
        ' afterwards.
        _nomC = bearingProperties.nomC
        _cv = bearingProperties.nomC
        _InsulatingWidth = InsulatingWidth
        _BearingProperties = bearingProperties
        _MaximumUtilization = maximumUtilization
        _Direction = direction

        _IsCorner = isCorner
        ' Decke Kante bei Hit2 mit Linienstabwerken
        Dim nFS As New Hit2StaticForcesLine()
        ' The doubles are read as kNm/m for moments and kN/m for shears. For example, maxM
        ' 12.5 becomes 12.5 kNm/m.
        nFS.maxM.Value(LineMoment.kNm_m) = maxM
        nFS.assV_maxM.Value(Lineload.kN_m) = assV_maxM
        nFS.minM.Value(LineMoment.kNm_m) = minM
        nFS.assV_minM.Value(Lineload.kN_m) = assV_minM

        ' Each extreme shear is paired with its moment, mirroring the moment-to-shear pairs
        ' above.
        nFS.maxV.Value(Lineload.kN_m) = maxV
        nFS.assM_maxV.Value(LineMoment.kNm_m) = assM_maxV
        nFS.minV.Value(Lineload.kN_m) = minV
        nFS.assM_minV.Value(LineMoment.kNm_m) = assM_minV
        ' Every instance gets its own force object.
        _StaticForces = nFS

        _LoadFactor = loadFactor
    End Sub

    ''' <summary>
    ''' Initializes a new instance of the <see cref="HIT2DataArguments" /> class.
    ''' </summary>
    ''' <param name="h">The h.</param>
    ''' <param name="length">The length.</param>
    ''' <param name="InsulatingWidth">Width of the insulating.</param>
    ''' <param name="maxM">The max m.</param>
    ''' <param name="assV_maxM">The assigned v maximum m.</param>
    ''' <param name="minM">The minimum m.</param>
    ''' <param name="assV_minM">The assigned v minimum m.</param>
    ''' <param name="maxV">The maximum v.</param>
    ''' <param name="assM_maxV">The assigned m maximum v.</param>
    ''' <param name="minV">The minimum v.</param>
    ''' <param name="assM_minV">The assigned m minimum v.</param>
    ''' <param name="loadFactor">The load factor.</param>
    ''' <param name="cv">The cv.</param>
    ''' <param name="bearingProperties">The bearing properties.</param>
    Public Sub New(h As Double, length As Double, InsulatingWidth As EInsulatingWidth, maxM As Double, assV_maxM As Double, minM As Double, _
                   assV_minM As Double, maxV As Double, assM_maxV As Double, minV As Double, assM_minV As Double, _
                   loadFactor As Double, cv As Double, bearingProperties As IBearingProperties, maximumUtilization As Double, direction As String, isCorner As Boolean)
        ' The chained constructor runs first and sets _cv to nomC. Assigning cv only after it
        ' keeps the passed value.
        Me.New(h, length, InsulatingWidth, maxM, assV_maxM, minM, assV_minM, maxV, assM_maxV, minV, assM_minV, _
               loadFactor, bearingProperties, maximumUtilization, direction, isCorner)
        _cv = cv
    End Sub

    ''' <summary>
    ''' die Höhe.
    ''' </summary>
    ''' <remarks></remarks>
    Public ReadOnly Property h As Double Implements IHIT2DataArguments.h

    ''' <summary>
    ''' die Länge.
    ''' </summary>
    ''' <remarks></remarks>
    Public ReadOnly Property length As Double Implements IHIT2DataArguments.length

    ''' <summary>
    ''' Integralachsmass der Elementgeometrie.
    ''' </summary>
    ''' <remarks>Das Integralachsmass der Elementgeometrie</remarks>
    ReadOnly Property nomC As Double Implements IHIT2DataArguments.nomC

    ''' <summary>
    ''' Das c der Berechnung.
    ''' </summary>
    ''' <remarks></remarks>
    ReadOnly Property cv As Double Implements IHIT2DataArguments.cv


    ''' <summary>
    ''' die Dämmstoffbreite.
    ''' </summary>
    ''' <remarks></remarks>
    Public ReadOnly Property InsulatingWidth As EInsulatingWidth Implements IHIT2DataArguments.InsulatingWidth


    ''' <summary>
    ''' die Statisch wirkenden Kräfte.
    ''' </summary>
    ''' <remarks></remarks>
    ReadOnly Property StaticForces As IStaticForces Implements IHIT2DataArguments.StaticForces

    ''' <summary>
    ''' This is the only way to replace StaticForces after construction. The interface exposes
    ''' it read-only.
    ''' </summary>
    WriteOnly Property set_StaticForces As IStaticForces
        Set(value As IStaticForces)
            _StaticForces = value
        End Set
    End Property

    ''' <summary>
    ''' Lasterhöhungsfaktor.
    ''' </summary>
    ''' <remarks></remarks>
    Public ReadOnly Property LoadFactor As Double Implements IHIT2DataArguments.LoadFactor

    ''' <summary>
    ''' die Eigenschaften des Lagers.
    ''' </summary>
    ''' <remarks></remarks>
    Public ReadOnly Property BearingProperties As IBearingProperties Implements IHIT2DataArguments.BearingProperties

    ''' <summary>
    ''' Property um präferenzierte Bauteile in die Selectionslogik mit zu übergeben
    ''' </summary>
    ''' <value>
    ''' The wish element typs.
    ''' </value>
    Property WishElementHIT2Typs As List(Of String) Implements IHIT2DataArguments.WishElementHIT2Typs

    ''' <summary>
    ''' Maximale Auslastung eines Elements
    ''' </summary>
    Public ReadOnly Property MaximumUtilization As Double Implements IHIT2DataArguments.MaximumUtilization

    ''' <summary>
    ''' Gets a value indicating whether this instance is corner.
    ''' </summary>
    ''' <value>
    ''' <c>true</c> if this instance is corner; otherwise, <c>false</c>.
    ''' </value>
    Public ReadOnly Property IsCorner As Boolean Implements IHIT2DataArguments.IsCorner

    ''' <summary>
    ''' Gets the direction.
    ''' </summary>
    ''' <value>The direction.</value>
    Public ReadOnly Property Direction As String Implements IHIT2DataArguments.Direction

    ''' <summary>
    ''' Liste die alle Elemente zusammenfassen die nicht gefunden werden sollen
    ''' </summary>
    ReadOnly Property ExcludedElementTypes As List(Of String) = New List(Of String) Implements IHIT2DataArguments.ExcludedElementTypes
End Class
