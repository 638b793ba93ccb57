Imports HIT.Contract.Old

''' <summary>
''' Standard shear bar with an extra arc around the bar end. Only the length l changes.
''' </summary>
Public Class ShearReinforcementALD
    Inherits ShearReinforcementStandard
    Implements IShearReinforcementALD

    ' Zusätzliche Member für LD verstärktes Bewehrungselement
    Protected m_arcDiameter As Double
    Protected m_endLength As Double

    Public Sub New(ByVal ds As Double, ByVal l1 As Double, ByVal l2 As Double, ByVal height As Double, ByVal alfa As Double, ByVal beta As Double, ByVal mirrored As Boolean, ByVal barType As Integer, ByVal arcDiameter As Double, ByVal endLength As Double)
        MyBase.New(ds, l1, l2, height, alfa, beta, mirrored, barType)
        ' Hinzu kommt stets der Bogen mit dB um das Stabende
        m_arcDiameter = arcDiameter
        m_endLength = endLength
    End Sub

    Public ReadOnly Property ArcDiameter As Double Implements IShearReinforcementALD.ArcDiameter
        Get
            Return m_arcDiameter
        End Get
    End Property

    Public ReadOnly Property EndLength As Double Implements IShearReinforcementALD.EndLength
        Get
            Return m_endLength
        End Get
    End Property

    ''' <summary>
    ''' Die Länge L einer Schubbewehrung inkl. aller Dehnlängen
    ''' </summary>
    Public Overrides ReadOnly Property l As Double
        Get
            ' Example: a base length of 500 with arc diameter 40 and ds 8 gives 500 + 20 - 16 =
            ' 504.
            l = MyBase.l + m_arcDiameter / 2 - 2 * ds
        End Get
    End Property

End Class
