' Selects the HIT element for the moment and shear entered manually on the current position.
' CreateElementList reads m and q from the position's loads and stores them as a single
' combination entry through FillCombiGroupMVList. It then queries the database with the height in
' cm, the fire class and the nose height. On a match the list holds that one element, and FK and
' BX-MOD elements for the same height are looked up into _FK and _Modul.
Imports SellaVia.Common
Imports SellaVia.FEM
Imports SellaVia.Measurement
Imports HIT.Contract
Imports HIT.Project
Imports SellaVia.Services
Imports FentaVan.Extensions


<System.Serializable()> _
    Public Class MVHit1DefaultLengthLayingSectionStrategy
        Inherits LayingSectionStrategyBase

#Region "Fields"
        Protected _ElementList As List(Of ISelectableHitElement)
        Protected _Pos As HitPosition
        Protected _FK As ISelectableHitElement
        Protected _Modul As ISelectableHitElement
        ''' <summary>
        ''' Loads in kNm/m and kN/m, set by CreateElementList and read by FillCombiGroupMVList, so
        ''' they must be set before it runs.
        ''' </summary>
        Protected m, q As Double
        Protected IsMomentNull As Boolean = False
#End Region

#Region "Constructor"
        Public Sub New(ByVal serviceContainer As IServiceProvider)
            MyBase.New(serviceContainer)
        End Sub
#End Region

#Region "IHITSelectionStrategy"
        Public Overrides Function GetElementList() As List(Of ISelectableHitElement)
            CreateElementList()
            Return _ElementList
        End Function
#End Region

#Region "private Methoden"
        Private Sub CreateElementList()
            ' Reset so that a failed lookup returns Nothing instead of an earlier result.
            _ElementList = Nothing
            Dim model = m_serviceContainer.GetService(Of IViewController)().Model
            _Pos = DirectCast(model, HitPosition)

            Dim loadsMaV = DirectCast(_Pos.Loads.GetComponent(Of LoadsMomentAndShearforce), LoadsMomentAndShearforce)
            m = loadsMaV.m(LineMoment.kNm_m)
            q = loadsMaV.q(Lineload.kN_m)

            ' Moments below 0.0001 in magnitude count as zero.
            IsMomentNull = (Math.Abs(m) < 0.0001)

            FillCombiGroupMVList() 'set CombiGroupMVList


            'Berechnung der einzulegenden Elemente mit neuer Selektion
            Dim hHIT = DirectCast(_Pos.Geometry.GetComponent(Of hHitGeometry), hHitGeometry).hHIT(Linear.cm)
            Dim inFireProtection As String = String.Empty
            If _Pos.GeneralStatements.FireProtection = FireProtectionType.F90 Then
                inFireProtection = "F90"
            End If

            '================ Nase BQshort
            Dim Nh As Integer = 0
            Dim geoNose = DirectCast(_Pos.Geometry.GetComponent(Of NoseGeometry), NoseGeometry)
            ' Without nose geometry, the nose height passed to the queries stays 0.
            If Not geoNose Is Nothing Then
                Nh = CInt(geoNose.nh(Linear.cm))
            End If

            Dim data = m_serviceContainer.GetService(Of IHitDataBase)()

            Dim hit = data.GetSelectableElement(hHIT, m, q, inFireProtection, 0, Nh)

            ' _FK is cleared on every call, whereas _Modul is only reassigned when an element is
            ' found.
            _FK = Nothing

            If hit IsNot Nothing Then
                _ElementList = New List(Of ISelectableHitElement)
                _ElementList.Add(hit)

                ' The FK lookup is made with zero moment and zero shear.
                _FK = data.GetSelectableElement("FK", hHIT, 0, 0, inFireProtection, 0, Nh)
                _Modul = data.GetSelectableElement("BX-MOD", hHIT, m, q, inFireProtection, 0, Nh)

                OptimumCutToSize()
            End If

        End Sub

        Protected Sub OptimumCutToSize()


        End Sub


        ''' <summary>
        ''' Stores the single load case with min and max both equal to the entered value; e.g. m =
        ''' -25 gives a moment range from -25 to -25.
        ''' </summary>
        Public Overrides Sub FillCombiGroupMVList()
            Dim minmaxM, minmaxV As MinMax


            minmaxM.Max = m
            minmaxM.Min = m

            minmaxV.Max = q
            minmaxV.Min = q

            CombiGroupMVList.Clear()
            CombiGroupMVList.Insert(0, New MaV(m, q, minmaxM, minmaxV))
        End Sub

#End Region
    End Class
