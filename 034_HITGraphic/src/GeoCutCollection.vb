' Builds and maintains up to two geometry cut drawings for a position, and only when its slab
' geometry is a Case2SlabGeometrie. Init clears the picture, picks horizontal and vertical gaps
' from the geometry case and places an X-direction cut to the right of the slab width B. For
' Case3, Case4 or Case5 geometries it also places a Y-direction cut below the first one. Modify
' forwards property changes to each cut and repositions the cuts when the width or loads change.
' It reuses the gaps stored by Init, so Init must run first.
Imports HIT.Project
Imports SellaVia.ViewGraphic
Imports SellaVia.Measurement
Imports FentaVan.Extensions

Public Class GeoCutCollection
    Inherits vp_PartPicture
    Implements IHITGraphic

    Private pos As HitPosition = Nothing
    Private geodata As IGeoData
    ''' <summary>
    ''' Gaps chosen in Init and reused by Modify, so that repositioned cuts land exactly where Init
    ''' first put them.
    ''' </summary>
    Private xMove As Double = 0
    Private yMove As Double = 0

    Private ReadOnly m_serviceContainer As IServiceProvider

    Public Sub New(ByVal serviceContainer As IServiceProvider, _Viewport As vp_Viewport)
        MyBase.New(_Viewport)

        m_serviceContainer = serviceContainer.ThrowIfNull("serviceContainer")
    End Sub

    Public Sub Init(ByVal position As HitPosition) Implements IHITGraphic.Init

        Clear()

        pos = position

        geodata = pos.Geometry.GetComponent(Of CaseSlabGeomerie)()

        If TypeOf geodata Is Case2SlabGeometrie Then
            Dim geo As Case2SlabGeometrie = geodata
            ' The geometry case named "Case3" gets a 2 m horizontal gap and every other case 1.5
            ' m; the vertical gap is 0 in both. Example: B = 3 m puts the first cut at x = 5 in
            ' "Case3" and x = 4.5 otherwise.
            If pos.Geometry.GeometryCase.Equals("Case3") Then
                xMove = 2
                yMove = 0
            Else
                xMove = 1.5
                yMove = 0
            End If
            Dim geoCut1 = New GeoCut(m_serviceContainer, Viewport, Me, ExtraLineLoad.DirectionType.X, geo.B(Linear.m) + xMove, 0)
            Add(geoCut1)
            geoCut1.Init(pos)

            If TypeOf geodata Is Case3SlabGeometrie Or TypeOf geodata Is Case4SlabGeometrie Or TypeOf geodata Is Case5SlabGeometrie Then
                ' The second cut's y depends on the first cut's height, which is why geoCut1 is
                ' initialised before this line.
                Dim geoCut2 = New GeoCut(m_serviceContainer, Viewport, Me, ExtraLineLoad.DirectionType.Y, geo.B(Linear.m) + xMove, geoCut1.Bounds.Height + yMove)
                Add(geoCut2)
                geoCut2.Init(pos)
            End If
        End If

        SetBounds()
    End Sub

    Public Sub InitPrinting(ByVal specification As String) Implements IHITGraphic.InitPrinting

        ' Only the "Geometry" specification is forwarded. Each child is cast to IHITGraphic.
        If specification = "Geometry" Then

            For Each geoCut In Collection
                CType(geoCut, IHITGraphic).InitPrinting(specification)
            Next

        End If

    End Sub

    ''' <summary>
    ''' The collection index identifies each cut: index 0 is the X cut and index 1 is the Y cut
    ''' stacked under it. Bearing height offset changes rebuild a cut fully. Other changes are
    ''' forwarded first, then the cut is repositioned when the width B changes (names containing
    ''' "Before" excluded) or when any load changes.
    ''' </summary>
    Public Sub Modify(ByVal changedProperty As String) Implements IHITGraphic.Modify

        If TypeOf geodata Is Case2SlabGeometrie Then
            For i As Integer = 0 To Collection.Count - 1
                Dim geoCut As GeoCut = Collection(i)
                Dim geo As Case2SlabGeometrie = geodata
                If geoCut IsNot Nothing Then
                    If changedProperty.Contains("BearingPart.HeightOffset") Then
                        geoCut.Init(pos)
                    Else
                        geoCut.Modify(changedProperty)
                        If (changedProperty.Contains("Geometrie") AndAlso changedProperty.Contains(".B") AndAlso Not changedProperty.Contains("Before")) OrElse changedProperty.Contains("Load") Then
                            Select Case i
                                Case 0
                                    geoCut.MoveTo(geo.B(Linear.m) + xMove, 0)
                                Case 1
                                    ' The Y cut is placed using the height of the X cut, which has
                                    ' already been modified earlier in the same loop.
                                    Dim geoCut1 As GeoCut = Collection(i - 1)
                                    geoCut.MoveTo(geo.B(Linear.m) + xMove, geoCut1.Bounds.Height + yMove)
                            End Select
                        End If
                    End If
                End If
            Next
        End If

    End Sub
End Class
