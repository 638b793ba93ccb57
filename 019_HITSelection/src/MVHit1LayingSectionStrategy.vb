' Selects one HIT element for the moment and shear entered on the current position.
' CreateElementList reads m and q and stores them through FillCombiGroupMVList as the only
' combination entry. It then queries the database with the height in cm, the fire class and the
' nose height. A found element is placed alone in the list and covers the range from 0 to its own
' length.
Imports SellaVia.Common
Imports SellaVia.FEM
Imports SellaVia.Measurement
Imports HIT.Contract
Imports HIT.Project
Imports SellaVia.Services
Imports FentaVan.Extensions
<System.Serializable()> _
    Public Class MVHit1LayingSectionStrategy
        Inherits LayingSectionStrategyBase
        Private _ElementList As List(Of ISelectableHitElement)
        Private m As Double
        Private q As Double

        Public Sub New(ByVal serviceContainer As IServiceProvider)
            MyBase.New(serviceContainer)
        End Sub

        Public Overrides Function GetElementList() As List(Of ISelectableHitElement)
            CreateElementList()
            Return _ElementList
        End Function

        Private Sub CreateElementList()
            ' Reset so that a failed lookup returns Nothing instead of an earlier result.
            _ElementList = Nothing

            Dim model = DirectCast(m_serviceContainer.GetService(Of IViewController)().Model, HitPosition)
            Dim loads As LoadsMomentAndShearforce = DirectCast(model.Loads.GetComponent(Of LoadsMomentAndShearforce), LoadsMomentAndShearforce)
            m = loads.m(LineMoment.kNm_m)
            q = loads.q(Lineload.kN_m)

            ' Must follow the assignment of m and q, which FillCombiGroupMVList reads.
            FillCombiGroupMVList()


            'Get selectable element for HIT = MV1
            Dim hHIT = DirectCast(model.Geometry.GetComponent(Of hHitGeometry), hHitGeometry).hHIT(Linear.cm)
            Dim inFireProtection As String = String.Empty
            ' Only F90 is passed as a fire class; any other setting queries with an empty string.
            If model.GeneralStatements.FireProtection = FireProtectionType.F90 Then
                inFireProtection = "F90"
            End If

            Dim slabGeo = DirectCast(model.Geometry.GetComponent(Of Case1Dot1SlabGeometrie), Case1Dot1SlabGeometrie)
            '================ Nase BQshort
            Dim Nh As Integer = 0
            Dim geoNose = DirectCast(model.Geometry.GetComponent(Of NoseGeometry), NoseGeometry)
            ' Without nose geometry, the nose height passed to the query stays 0.
            If Not geoNose Is Nothing Then Nh = CInt(geoNose.nh(Linear.cm))

            Dim data = m_serviceContainer.GetService(Of IHitDataBase)()
            Dim hit = data.GetSelectableElement(hHIT, m, q, inFireProtection, 0, Nh)

            If hit IsNot Nothing Then
                Me._ElementList = New List(Of ISelectableHitElement)
                Me._ElementList.Add(hit)
                Me._ElementList(0).xStart = 0.0
                Me._ElementList(0).xEnd = Me._ElementList(0).Element.Length
            End If
        End Sub

        ''' <summary>
        ''' Replaces the combination list with one MaV whose min and max both equal the entered m
        ''' and q; e.g. q = 40 gives a shear range from 40 to 40.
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
    End Class
