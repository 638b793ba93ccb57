' Turns a single infill length into a row of infill elements. The length is split into pieces no
' longer than m_maxInfillsLength, each piece is looked up in the HIT database through
' HIT2FKDataArguments, and the returned elements are laid end to end from position 0. The view
' controller's model supplies the insulating width and the hHIT height; no loads enter the
' selection.
Imports HIT.Contract
Imports HIT.Project
Imports SellaVia.Common
Imports SellaVia.Measurement
Imports FentaVan.Extensions
Imports FentaVan.Extensions.GuardExtensions

Public Class InFillsHIT2Strategy
    Implements ILayingSectionStrategy

    Private m_Pos As HitPosition
    Private m_infillsLength As Double
    Private m_ElementList As List(Of ISelectableHitElement)
    Private m_maxInfillsLength As Integer = 1000
    Private m_staticForce As IStaticForces
    Private ReadOnly m_serviceContainer As IServiceProvider

#Region " Constructors "
    Public Sub New(ByVal serviceContainer As IServiceProvider, ByVal infillsLength As Double)
        m_serviceContainer = (serviceContainer.ThrowIfNull("serviceContainer"))
        m_infillsLength = infillsLength
    End Sub
#End Region

#Region " Public Members "
    Public Property Direction() As String Implements ILayingSectionStrategy.Direction
    Public Property BearingProperties() As IBearingProperties Implements ILayingSectionStrategy.BearingProperties

    Protected Property StaticForces As IStaticForces Implements ILayingSectionStrategy.StaticForces
        Get
            Return m_staticForce
        End Get
        Set(ByVal value As IStaticForces)
            m_staticForce = value
        End Set
    End Property

    Public Function GetElementList() As List(Of ISelectableHitElement) Implements ILayingSectionStrategy.GetElementList
        m_ElementList = Nothing

        Dim vc As SellaVia.Common.IViewController = Me.m_serviceContainer.GetService(Of IViewController)()
        m_Pos = CType(vc.Model, HitPosition)

        Dim hHit As Double = CType(m_Pos.Geometry.GetComponent(Of hHitGeometry), hHitGeometry).hHIT(Linear.mm)

        Dim firePolygon As String = String.Empty
        Dim fireProtection As EFireProtection = m_Pos.GeneralStatements.FireProtection
        Dim startColumn As Case2SlabGeometrie
        Dim nh As Integer
        startColumn = CType(Me.m_Pos.Geometry.GetComponent(Of Case2SlabGeometrie), Case2SlabGeometrie)
        Dim noseColumn As NoseGeometry
        noseColumn = CType(Me.m_Pos.Geometry.GetComponent(Of NoseGeometry), NoseGeometry)
        If noseColumn IsNot Nothing Then
            nh = CInt(noseColumn.nh(Linear.cm))
        End If

        Dim HitBasis As IHitDataBase = m_serviceContainer.GetService(Of IHitDataBase)()
        m_ElementList = New List(Of ISelectableHitElement)

        Dim lengths As New List(Of Integer)
        ' CInt rounds to the nearest whole number, with halves going to even, before splitting;
        ' zero or negative lengths give no pieces and an empty list.
        Dim restLength As Integer = CInt(m_infillsLength)
        Do While restLength > m_maxInfillsLength
            lengths.Add(m_maxInfillsLength)
            restLength -= m_maxInfillsLength
        Loop

        ' Remainder rules: 2350 gives 1000, 1000, 350. For 2020, the leftover 20 is merged with
        ' the last piece into 1020 and split into 510 and 510. A leftover of 3 is dropped, and a
        ' lone 30 with no previous piece yields no piece at all.
        If restLength > 40 Then
            lengths.Add(restLength)
            restLength = 0
        ElseIf restLength >= 5 And lengths.Count > 0 Then
            restLength += lengths(lengths.Count - 1)
            lengths.RemoveAt(lengths.Count - 1)
            ' For an odd sum such as 1021, CInt(510.5) rounds to even and gives 510, so the second
            ' piece is 511 and the two still add up to the sum.
            lengths.Add(CInt(restLength / 2))
            lengths.Add(restLength - lengths(lengths.Count - 1))
        End If

        Dim startPoint As Double = 0
        For index As Integer = 0 To lengths.Count - 1
            Dim args As New HIT2FKDataArguments(m_Pos.GeneralStatements.InsulatingWidth _
                                              , hHit _
                                              , lengths(index))
            m_ElementList.Add(HitBasis.GetSelectableElement(args))
            m_ElementList(index).xStart = startPoint
            ' Positions follow the length reported by the returned element, not the requested
            ' piece length, so xEnd of the last element is the total built length.
            startPoint += m_ElementList(index).Element.Length
            m_ElementList(index).xEnd = startPoint
        Next

        Return m_ElementList
    End Function
#End Region

End Class
