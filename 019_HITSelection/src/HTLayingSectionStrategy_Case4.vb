' Lays bearing elements along two edges of the slab and sets the parallel force to zero for both
' runs. One run is spaced across width B and carries LoadsVerticalToJoints and LiftingMoments. The
' other runs along length L and carries LoadsParallelToJoints and LiftingMomentsY. Each override
' calls its X helper before its Y helper: the X helper replaces the inherited m_Elements with a
' fresh list and stores its own run in m_ElementsX, and the Y helper appends its run to m_Elements
' and stores it in m_ElementsY, so the two calls cannot be swapped. Per-direction results are kept
' in m_IsSuccessfulX and m_IsSuccessfulY and combined into m_IsSuccessful, while m_staticForce
' ends up holding the forces of the Y run.
Imports HIT
Imports HIT.Contract
Imports SellaVia.Common
Imports HIT.Project
Imports FentaVan.Extensions
Imports SellaVia.Measurement

Public Class HTLayingSectionStrategy_Case4
    Inherits HTLayingSectionStrategy_Base


    ''' <summary>
    ''' Outcome of the X and Y runs of the last generation call; each helper resets its own flag on
    ''' entry.
    ''' </summary>
    Private m_IsSuccessfulX, m_IsSuccessfulY As Boolean

    Public Sub New(ByVal serviceContainer As IServiceProvider)
        MyBase.New(serviceContainer)
    End Sub

    ' Verlegung einer Bemessungseinheit innerhalb eines Bauteils
    Protected Overrides Sub GenerateOnePieceBearing()

        ' Reset before either run so that an exception in a helper leaves the overall result
        ' false.
        m_IsSuccessful = False

        ' Verlegen der Einheiten in X-Richtung
        GenerateOnePieceBearingX()
        ' Verlegen der Einheiten in Y-Richtung
        GenerateOnePieceBearingY()
        ' ist die Verlegung der Einheiten erfolgreich
        m_IsSuccessful = m_IsSuccessfulX And m_IsSuccessfulY
    End Sub

    ''' <summary>
    ''' Places the run across slab width B, trying one to four elements until the database returns
    ''' one that carries 1/n of LoadsVerticalToJoints and LiftingMoments with no parallel force.
    ''' </summary>
    Private Sub GenerateOnePieceBearingX()

        m_IsSuccessfulX = False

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

        ' At most four counts are tried, and the loop stops at the first count for which an
        ' element is found.
        Dim lNumber, lCount As Integer
        lCount = 0
        lNumber = 4

        ' This local list hides the inherited m_ElementsX field until the field is assigned
        ' through Me at the end.
        Dim m_ElementsX As New List(Of ISelectableHitElement)

        Dim staticforess As New HTForces

        ' ---------------------------------------------
        ' 27.09.2012:   Einfügen von größeren Schrittweiten
        ' ---------------------------------------------
        Do
            lCount += 1
            staticforess.HSd_parallel.Value(Pointload.N) = 0
            ' Each pass reuses the same HTForces object, so args and m_staticForce both see the
            ' share for the current count: a vertical load of 60000 N becomes 30000 N per element
            ' on the second pass.
            staticforess.HSd_perpendicular.Value(Pointload.N) = Pos.SpecialElements.HTElements.LoadsVerticalToJoints(Pointload.N) / lCount
            staticforess.MSd.Value(PointMoment.kNm) = Pos.SpecialElements.HTElements.LiftingMoments(PointMoment.kNm) / lCount
            m_staticForce = staticforess

            args.set_StaticForces = staticforess
            element = dataprovider.GetSelectableElement(args)

            If Not element Is Nothing AndAlso Not element.Element Is Nothing Then
                Dim stepSize As Double = slab.B(Linear.mm) / (lCount + 1)
                Dim xStartelement As Double = stepSize
                Dim maxstepSize As Double = 2000
                ' Am 27.9.2012
                If lCount > 1 AndAlso (lCount - 1) * stepSize > maxstepSize Then
                    stepSize = maxstepSize / (lCount - 1)
                    xStartelement = (slab.B(Linear.mm) - maxstepSize) / 2
                End If

                For iLoop = 1 To lCount
                    Dim newelement As ISelectableHitElement = DirectCast(element.Clone, ISelectableHitElement)
                    newelement.xStart = xStartelement + stepSize * (iLoop - 1) - newelement.Element.Length / 2
                    newelement.xEnd = newelement.xStart + newelement.Element.Length
                    m_ElementsX.Add(newelement)
                Next
            End If

        Loop While (element Is Nothing OrElse element.Element Is Nothing) And lCount < lNumber

        ' m_Elements gets a copy, so the Y run appended later does not change the list stored in
        ' m_ElementsX.
        m_Elements = New List(Of ISelectableHitElement)(m_ElementsX)
        m_IsSuccessfulX = (m_ElementsX.Count > 0)
        Me.m_ElementsX = m_ElementsX

    End Sub

    ''' <summary>
    ''' Performs the same search as the X run but along slab length L, using LoadsParallelToJoints
    ''' as the perpendicular force and LiftingMomentsY as the moment.
    ''' </summary>
    Private Sub GenerateOnePieceBearingY()

        m_IsSuccessfulY = False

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

        Dim lNumber, lCount As Integer
        lCount = 0
        lNumber = 4

        Dim m_ElementsY As New List(Of ISelectableHitElement)

        Dim staticforess As New HTForces

        ' ---------------------------------------------
        ' 27.09.2012:   Einfügen von größeren Schrittweiten
        ' ---------------------------------------------
        Do
            lCount += 1
            staticforess.HSd_parallel.Value(Pointload.N) = 0
            staticforess.HSd_perpendicular.Value(Pointload.N) = Pos.SpecialElements.HTElements.LoadsParallelToJoints(Pointload.N) / lCount
            staticforess.MSd.Value(PointMoment.kNm) = Pos.SpecialElements.HTElements.LiftingMomentsY(PointMoment.kNm) / lCount
            m_staticForce = staticforess

            args.set_StaticForces = staticforess
            element = dataprovider.GetSelectableElement(args)

            If Not element Is Nothing AndAlso Not element.Element Is Nothing Then
                ' Positions here are measured along L but are still written to xStart and xEnd, so
                ' the Y elements use the same fields on a different axis.
                Dim stepSize As Double = slab.L(Linear.mm) / (lCount + 1)
                Dim xStartelement As Double = stepSize
                Dim maxstepSize As Double = 2000
                ' Am 27.9.2012
                If lCount > 1 AndAlso (lCount - 1) * stepSize > maxstepSize Then
                    stepSize = maxstepSize / (lCount - 1)
                    xStartelement = (slab.L(Linear.mm) - maxstepSize) / 2
                End If

                For iLoop = 1 To lCount
                    Dim newelement As ISelectableHitElement = DirectCast(element.Clone, ISelectableHitElement)
                    newelement.xStart = xStartelement + stepSize * (iLoop - 1) - newelement.Element.Length / 2
                    newelement.xEnd = newelement.xStart + newelement.Element.Length
                    m_ElementsY.Add(newelement)
                Next
            End If

        Loop While (element Is Nothing OrElse element.Element Is Nothing) And lCount < lNumber

        ' Appends to the list created by GenerateOnePieceBearingX, which must have run first in
        ' the same call.
        m_Elements.AddRange(m_ElementsY)
        m_IsSuccessfulY = (m_ElementsY.Count > 0)
        Me.m_ElementsY = m_ElementsY

    End Sub

    ' Verlegung mehrere Bemessungseinheiten innerhalb eines Bauteils
    Protected Overrides Sub GenerateMultiPieceBearing()

        ' Uses the same X-then-Y order as GenerateOnePieceBearing, but here positions come from
        ' the stored parts rather than from even spacing.
        m_IsSuccessful = False

        ' Verlegen der Einheiten in X-Richtung
        GenerateMultiPieceBearingX()
        ' Verlegen der Einheiten in Y-Richtung
        GenerateMultiPieceBearingY()
        ' ist die Verlegung der Einheiten erfolgreich
        m_IsSuccessful = m_IsSuccessfulX And m_IsSuccessfulY

    End Sub

    ''' <summary>
    ''' Places one element per entry of XHTElementsParts, splitting LoadsVerticalToJoints and
    ''' LiftingMoments evenly over them.
    ''' </summary>
    Private Sub GenerateMultiPieceBearingX()

        m_IsSuccessfulX = False

        ' GenerelAbgleich
        Dim Pos As HitPosition = DirectCast(ServiceContainerExtensions.GetService(Of IViewController)(m_serviceContainer), IController).Model

        ' HIT-Dicke
        Dim thickness As Double = Pos.Geometry.GetComponentObject(Of hHitGeometry).hHIT(Linear.mm)

        ' Ermittleung des zu verwendenden Elements
        Dim args As New HIT2DataArguments(thickness, 0, Pos.GeneralStatements.InsulatingWidth, 1, BearingProperties, _
                                          Pos.GeneralStatements.MaximumUtilization, Direction, False)
        Dim numberRows As Integer = Pos.SpecialElements.HTElements.XHTElementsParts.Count

        Dim staticforess As New HTForces
        staticforess.HSd_parallel.Value(Pointload.N) = 0
        staticforess.HSd_perpendicular.Value(Pointload.N) = Pos.SpecialElements.HTElements.LoadsVerticalToJoints(Pointload.N) / numberRows
        staticforess.MSd.Value(PointMoment.kNm) = Pos.SpecialElements.HTElements.LiftingMoments(PointMoment.kNm) / numberRows
        m_staticForce = staticforess

        args.set_StaticForces = staticforess
        Dim dataprovider As IHitDataBase = ServiceContainerExtensions.GetService(Of IHitDataBase)(m_serviceContainer)
        Dim element As ISelectableHitElement = dataprovider.GetSelectableElement(args)
        ' This local hides the inherited m_Elements field; the field is only reached through Me
        ' below.
        Dim m_Elements As New List(Of ISelectableHitElement)

        Dim xPos As Double = 0
        If Not element Is Nothing AndAlso Not element.Element Is Nothing Then

            For iLoop = 0 To numberRows - 1
                Dim newelement As ISelectableHitElement = DirectCast(element.Clone, ISelectableHitElement)
                ' Margins accumulate, so each is the distance from the previous element centre
                ' (the first from zero): margins 400 and 1500 with an element 1000 long give spans
                ' -100 to 900 and 1400 to 2400.
                xPos += Pos.SpecialElements.HTElements.XHTElementsParts(iLoop).Margin(Linear.mm)
                newelement.xStart = xPos - element.Element.Length / 2
                newelement.xEnd = xPos + element.Element.Length / 2
                m_Elements.Add(newelement)
            Next
        End If

        ' The field gets a copy while m_ElementsX keeps the local list, so appending the Y run
        ' leaves m_ElementsX unchanged.
        Me.m_Elements = New List(Of ISelectableHitElement)(m_Elements)
        ' Beinflussung der Verlegung der ersten Elemente
        m_IsSuccessfulX = (m_Elements.Count = numberRows)
        Me.m_ElementsX = m_Elements
    End Sub

    ''' <summary>
    ''' Mirrors the X variant with YHTElementsParts, LoadsParallelToJoints and LiftingMomentsY; the
    ''' computed y positions are stored in xStart and xEnd.
    ''' </summary>
    Private Sub GenerateMultiPieceBearingY()

        m_IsSuccessfulY = False

        ' GenerelAbgleich
        Dim Pos As HitPosition = DirectCast(ServiceContainerExtensions.GetService(Of IViewController)(m_serviceContainer), IController).Model

        ' HIT-Dicke
        Dim thickness As Double = Pos.Geometry.GetComponentObject(Of hHitGeometry).hHIT(Linear.mm)

        ' Ermittleung des zu verwendenden Elements
        Dim args As New HIT2DataArguments(thickness, 0, Pos.GeneralStatements.InsulatingWidth, 1, BearingProperties, _
                                          Pos.GeneralStatements.MaximumUtilization, Direction, False)
        Dim numberRows As Integer = Pos.SpecialElements.HTElements.YHTElementsParts.Count

        Dim staticforess As New HTForces
        staticforess.HSd_parallel.Value(Pointload.N) = 0
        staticforess.HSd_perpendicular.Value(Pointload.N) = Pos.SpecialElements.HTElements.LoadsParallelToJoints(Pointload.N) / numberRows
        staticforess.MSd.Value(PointMoment.kNm) = Pos.SpecialElements.HTElements.LiftingMomentsY(PointMoment.kNm) / numberRows
        m_staticForce = staticforess

        args.set_StaticForces = staticforess
        Dim dataprovider As IHitDataBase = ServiceContainerExtensions.GetService(Of IHitDataBase)(m_serviceContainer)
        Dim element As ISelectableHitElement = dataprovider.GetSelectableElement(args)
        Dim m_Elements As New List(Of ISelectableHitElement)

        Dim yPos As Double = 0
        If Not element Is Nothing AndAlso Not element.Element Is Nothing Then

            For iLoop = 0 To numberRows - 1
                Dim newelement As ISelectableHitElement = DirectCast(element.Clone, ISelectableHitElement)
                yPos += Pos.SpecialElements.HTElements.YHTElementsParts(iLoop).Margin(Linear.mm)
                newelement.xStart = yPos - element.Element.Length / 2
                newelement.xEnd = yPos + element.Element.Length / 2
                m_Elements.Add(newelement)
            Next
        End If

        ' Relies on GenerateMultiPieceBearingX having set Me.m_Elements, so the combined list
        ' holds the X run first and then the Y run.
        Me.m_Elements.AddRange(m_Elements)
        ' Beinflussung der Verlegung der ersten Elemente
        m_IsSuccessfulY = (m_Elements.Count = numberRows)
        Me.m_ElementsY = m_Elements
    End Sub

End Class
