' Places identical bearing elements along a slab edge for the Case2 geometry by overriding the
' one-piece and multi-piece generation methods of HTLayingSectionStrategy_Base. Both methods
' follow the same steps. They read the current HitPosition model through the view controller in
' the service container and split the stored joint loads and lifting moment across the number of
' elements. They then ask the IHitDataBase for one element that fits that share and clone it at
' computed positions. Results go to the inherited m_Elements and m_ElementsX. m_IsSuccessful
' reports whether placement worked, and m_staticForce holds the per-element forces last requested.
Imports HIT
Imports HIT.Contract
Imports SellaVia.Common
Imports HIT.Project
Imports FentaVan.Extensions
Imports SellaVia.Measurement

Public Class HTLayingSectionStrategy_Case2
    Inherits HTLayingSectionStrategy_Base

    Public Sub New(ByVal serviceContainer As IServiceProvider)
        MyBase.New(serviceContainer)
    End Sub

    ' Verlegung einer Bemessungseinheit innerhalb eines Bauteils
    Protected Overrides Sub GenerateOnePieceBearing()

        ' Cleared first so that a run that throws before the end leaves the strategy marked as
        ' failed.
        m_IsSuccessful = False

        ' GenerelAbgleich
        Dim Pos As HitPosition = DirectCast(ServiceContainerExtensions.GetService(Of IViewController)(m_serviceContainer), IController).Model

        ' HIT-Dicke
        Dim thickness As Double = Pos.Geometry.GetComponentObject(Of hHitGeometry).hHIT(Linear.mm)

        ' Ermittleung des zu verwendenden Elements
        Dim args As New HIT2DataArguments(thickness, 0, Pos.GeneralStatements.InsulatingWidth, 1, BearingProperties, _
                                          Pos.GeneralStatements.MaximumUtilization, Direction, False)

        Dim slab As Case2SlabGeometrie = Pos.Geometry.GetComponent(Of Case2SlabGeometrie)

        Dim dataprovider As IHitDataBase = ServiceContainerExtensions.GetService(Of IHitDataBase)(m_serviceContainer)
        Dim element As ISelectableHitElement = Nothing

        ' lCount is the number of elements tried in the current pass and lNumber caps the passes
        ' at four; each pass asks for an element able to carry 1/lCount of the loads.
        Dim lNumber, lCount As Integer
        lCount = 0
        lNumber = 4

        m_Elements = New List(Of ISelectableHitElement)

        ' The same HTForces instance is refilled on every pass and handed to both args and
        ' m_staticForce, so after the loop both hold the share for the last count tried.
        Dim staticforess As New HTForces
        ' The loop stops at the first count for which an element is found, or after the fourth
        ' attempt; if all four lookups fail, m_Elements stays empty.
        Do
            lCount += 1
            staticforess.HSd_parallel.Value(Pointload.N) = Pos.SpecialElements.HTElements.LoadsParallelToJoints(Pointload.N) / lCount
            staticforess.HSd_perpendicular.Value(Pointload.N) = Pos.SpecialElements.HTElements.LoadsVerticalToJoints(Pointload.N) / lCount
            staticforess.MSd.Value(PointMoment.kNm) = Pos.SpecialElements.HTElements.LiftingMoments(PointMoment.kNm) / lCount
            m_staticForce = staticforess

            args.set_StaticForces = staticforess
            element = dataprovider.GetSelectableElement(args)

            If Not element Is Nothing AndAlso Not element.Element Is Nothing Then
                ' Elements are centred at equal spacing across slab width B: with B = 3000 mm and
                ' three elements the step is 750, giving centres at 750, 1500 and 2250.
                Dim stepSize As Double = slab.B(Linear.mm) / (lCount + 1)
                Dim xStartelement As Double = stepSize
                Dim maxstepSize As Double = 2000

                ' When the outer centres would be more than 2000 apart, the group is squeezed to
                ' span exactly 2000 and centred on the slab: B = 9000 with three elements gives
                ' step 1000 and centres at 3500, 4500 and 5500.
                If lCount > 1 AndAlso (lCount - 1) * stepSize > maxstepSize Then
                    stepSize = maxstepSize / (lCount - 1)
                    xStartelement = (slab.B(Linear.mm) - maxstepSize) / 2
                End If

                For iLoop = 1 To lCount
                    Dim newelement As ISelectableHitElement = DirectCast(element.Clone, ISelectableHitElement)
                    ' xStart and xEnd are the element ends, so half the element length is taken
                    ' off the centre.
                    newelement.xStart = xStartelement + stepSize * (iLoop - 1) - newelement.Element.Length / 2
                    newelement.xEnd = newelement.xStart + newelement.Element.Length
                    m_Elements.Add(newelement)
                Next
            End If

        Loop While (element Is Nothing OrElse element.Element Is Nothing) And lCount < lNumber

        ' Beinflussung der Verlegung der ersten Elemente
        m_ElementsX = m_Elements
        ' m_ElementsX now refers to the same list object as m_Elements; one placed element is
        ' enough for success, since a found element is always cloned lCount times.
        m_IsSuccessful = (m_Elements.Count > 0)
    End Sub

    ' Verlegung mehrere Bemessungseinheiten innerhalb eines Bauteils
    Protected Overrides Sub GenerateMultiPieceBearing()

        m_IsSuccessful = False

        ' GenerelAbgleich
        Dim Pos As HitPosition = DirectCast(ServiceContainerExtensions.GetService(Of IViewController)(m_serviceContainer), IController).Model

        ' HIT-Dicke
        Dim thickness As Double = Pos.Geometry.GetComponentObject(Of hHitGeometry).hHIT(Linear.mm)

        ' Ermittleung des zu verwendenden Elements
        Dim args As New HIT2DataArguments(thickness, 0, Pos.GeneralStatements.InsulatingWidth, 1, BearingProperties, _
                                          Pos.GeneralStatements.MaximumUtilization, Direction, False)
        ' One element is placed per entry in XHTElementsParts, and the loads are split evenly over
        ' that count.
        Dim numberRows As Integer = Pos.SpecialElements.HTElements.XHTElementsParts.Count

        Dim staticforess As New HTForces
        staticforess.HSd_parallel.Value(Pointload.N) = Pos.SpecialElements.HTElements.LoadsParallelToJoints(Pointload.N) / numberRows
        staticforess.HSd_perpendicular.Value(Pointload.N) = Pos.SpecialElements.HTElements.LoadsVerticalToJoints(Pointload.N) / numberRows
        staticforess.MSd.Value(PointMoment.kNm) = Pos.SpecialElements.HTElements.LiftingMoments(PointMoment.kNm) / numberRows
        m_staticForce = staticforess

        args.set_StaticForces = staticforess
        Dim dataprovider As IHitDataBase = ServiceContainerExtensions.GetService(Of IHitDataBase)(m_serviceContainer)
        ' A single element type is chosen for all rows, so if this lookup fails no row is placed.
        Dim element As ISelectableHitElement = dataprovider.GetSelectableElement(args)
        m_Elements = New List(Of ISelectableHitElement)
        Dim xPos As Double = 0
        If Not element Is Nothing AndAlso Not element.Element Is Nothing Then

            For iLoop = 0 To numberRows - 1
                Dim newelement As ISelectableHitElement = DirectCast(element.Clone, ISelectableHitElement)
                ' Each part's Margin is added to a running position, so margins act as distances
                ' between successive element centres: margins 500, 1200, 1200 with element length
                ' 1000 give centres 500, 1700, 2900 and a first element spanning 0 to 1000.
                xPos += Pos.SpecialElements.HTElements.XHTElementsParts(iLoop).Margin(Linear.mm)
                newelement.xStart = xPos - element.Element.Length / 2
                newelement.xEnd = xPos + element.Element.Length / 2
                m_Elements.Add(newelement)
            Next
        End If

        ' Beinflussung der Verlegung der ersten Elemente
        m_ElementsX = m_Elements
        ' Success requires one element per part; because elements are added for all rows or for
        ' none, this is false whenever the lookup returned no element.
        m_IsSuccessful = (m_Elements.Count = numberRows)
    End Sub

End Class
