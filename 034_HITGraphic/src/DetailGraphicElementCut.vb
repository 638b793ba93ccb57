''' <summary>
''' Builds the cross-section picture of one element from the typed items in its item list. For each
''' kind found (foam, anchors, DSLs, tension bars, shear reinforcement, links) it adds a matching
''' sub-picture. The first constructor also handles DSLs and picks the tension-bar variant by
''' element type. The second takes an index and, for corner types, shifts tension-bar and shear
''' children vertically by bar diameters. Both use GetSpecificItem, and both pass the foam item to
''' later parts even when it is Nothing.
''' </summary>
<Serializable()>
Public Class DetailGraphicElementCut
    Inherits SellaVia.ViewGraphic.vp_PartPicture

    ''' <summary>
    ''' These fields keep the built parts after construction. The index constructor reads the
    ''' tension-bar and shear fields to shift their children.
    ''' </summary>
    Private _PolystyrolFoamCut As PolystyrolFoamCut
    Private _AnchorsCut As AnchorsCut
    Private _tensionBarsCut As TensionBarCutBase
    Private _linkCut As LinkCut
    Private _ShearReinforcement As ShearReinforcementCutBase
    Private _DSLsCut As DSLsCut

    Public Sub New(serviceContainer As IServiceProvider, ByVal element As Contract.IGraphicElement, ByVal viewPort As SellaVia.ViewGraphic.vp_Viewport)
        Me.Viewport = viewPort
        ' A missing or empty element leaves only the viewport set, which gives an empty picture.
        If element Is Nothing OrElse element.Items.Count = 0 Then Exit Sub

        Dim polystyrolFoamHIT As Contract.IPolystyrolFoam = GetSpecificItem(Of Contract.IPolystyrolFoam)(element)
        If polystyrolFoamHIT IsNot Nothing Then
            _PolystyrolFoamCut = New PolystyrolFoamCut(element.BaseInfo, polystyrolFoamHIT, viewPort)
            Me.Add(_PolystyrolFoamCut)
        End If

        Dim anchorsHIT As Contract.IAnchors = GetSpecificItem(Of Contract.IAnchors)(element)
        If anchorsHIT IsNot Nothing Then
            _AnchorsCut = New AnchorsCut(anchorsHIT, viewPort)
            Me.Add(_AnchorsCut)
        End If

        Dim dslsHit As Contract.IDSLs = GetSpecificItem(Of Contract.IDSLs)(element)
        If dslsHit IsNot Nothing AndAlso dslsHit.DLSList.Count > 0 Then
            ' A mirrored DSL, if there is one, gets its own part in addition to the part built
            ' from the whole list. After both are added, _DSLsCut refers to the list part.
            Dim dslMirrored As Contract.IDSL = dslsHit.DLSList.Where(Function(x) x.Mirrored).FirstOrDefault()
            If dslMirrored IsNot Nothing Then
                _DSLsCut = New DSLsCut(serviceContainer, dslMirrored, viewPort, element.BaseInfo.Type)
                Me.Add(_DSLsCut)
            End If
            _DSLsCut = New DSLsCut(serviceContainer, dslsHit, viewPort, element.BaseInfo.Type)
            Me.Add(_DSLsCut)
        End If

        ' The older ITensionBars contract takes priority. The list contract is used only when no
        ' old item exists and the list has at least one bar.
        Dim tensionBarsHIT As Contract.Old.ITensionBars = GetSpecificItem(Of Contract.Old.ITensionBars)(element)
        If tensionBarsHIT IsNot Nothing Then
            _tensionBarsCut = New HIT.Graphic.Old.TensionBarsCut(tensionBarsHIT, element.BaseInfo, polystyrolFoamHIT, viewPort)
            Me.Add(_tensionBarsCut)
        Else
            Dim tensionBarsHIT2 As Contract.ITensionBarList = GetSpecificItem(Of Contract.ITensionBarList)(element)
            If tensionBarsHIT2 IsNot Nothing Then
                If tensionBarsHIT2.Count > 0 Then
                    ' The match on the type text is case-sensitive. Because Or is used, both tests
                    ' are always evaluated.
                    If element.BaseInfo.Type.Contains("OU") Or element.BaseInfo.Type.Contains("OD") Then
                        _tensionBarsCut = New TensionBarsOuOdCut(tensionBarsHIT2, element.BaseInfo, polystyrolFoamHIT, viewPort)
                    Else
                        _tensionBarsCut = New TensionBarsCut(tensionBarsHIT2, element.BaseInfo, polystyrolFoamHIT, viewPort)
                    End If

                    Me.Add(_tensionBarsCut)
                End If

            End If
        End If

        ' The factory result goes into a local that shadows the field, so this constructor leaves
        ' the _ShearReinforcement field unset. A result of Nothing means no shear part is added.
        Dim _ShearReinforcement As SellaVia.ViewGraphic.vp_PartPicture = ShearReinforcementCutFactory.GetShearReinforcement(element, viewPort)
        If Not Object.ReferenceEquals(_ShearReinforcement, Nothing) Then
            Me.Add(_ShearReinforcement)
        End If


        Dim linksHit As Contract.ILinks = GetSpecificItem(Of Contract.ILinks)(element)
        If linksHit IsNot Nothing Then
            _linkCut = New LinkCut(linksHit, polystyrolFoamHIT, viewPort)
            Me.Add(_linkCut)
        End If
    End Sub


    ''' <summary>
    ''' Positioned variant, in which index selects the support side for corner types. Unlike the
    ''' first constructor, it adds no DSLs. It always uses TensionBarsCut for list bars and also
    ''' accepts an empty list.
    ''' </summary>
    Public Sub New(ByVal element As Contract.IGraphicElement, ByVal viewPort As SellaVia.ViewGraphic.vp_Viewport, index As Integer)
        Me.Viewport = viewPort
        If element Is Nothing OrElse element.Items.Count = 0 Then Exit Sub

        Dim polystyrolFoamHIT As Contract.IPolystyrolFoam = GetSpecificItem(Of Contract.IPolystyrolFoam)(element)
        If polystyrolFoamHIT IsNot Nothing Then
            _PolystyrolFoamCut = New PolystyrolFoamCut(element.BaseInfo, polystyrolFoamHIT, viewPort)
            Me.Add(_PolystyrolFoamCut)
        End If

        Dim anchorsHIT As Contract.IAnchors = GetSpecificItem(Of Contract.IAnchors)(element)
        If anchorsHIT IsNot Nothing Then
            _AnchorsCut = New AnchorsCut(anchorsHIT, viewPort)
            Me.Add(_AnchorsCut)
        End If

        Dim tensionBarsHIT As Contract.Old.ITensionBars = GetSpecificItem(Of Contract.Old.ITensionBars)(element)
        ' Both lookups are kept because the corner adjustment below must read diameters from
        ' whichever item produced the bars.
        Dim tensionBarsHIT2 As Contract.ITensionBarList = GetSpecificItem(Of Contract.ITensionBarList)(element)
        If tensionBarsHIT IsNot Nothing Then
            _tensionBarsCut = New HIT.Graphic.Old.TensionBarsCut(tensionBarsHIT, element.BaseInfo, polystyrolFoamHIT, viewPort)
            Me.Add(_tensionBarsCut)
        ElseIf tensionBarsHIT2 IsNot Nothing Then
            _tensionBarsCut = New TensionBarsCut(tensionBarsHIT2, element.BaseInfo, polystyrolFoamHIT, viewPort)
            Me.Add(_tensionBarsCut)
        End If

        Dim ShearReinforcementHit As Contract.IShearReinforcementList = Nothing
        ' As with tension bars, the old shear contract takes priority over the list contract.
        Dim ShearReinforcementHit2 As Contract.Old.IShearReinforcements = GetSpecificItem(Of Contract.Old.IShearReinforcements)(element)
        If ShearReinforcementHit2 IsNot Nothing Then
            _ShearReinforcement = New HIT.Graphic.Old.ShearReinforcementCut(ShearReinforcementHit2, polystyrolFoamHIT, viewPort)
            Me.Add(_ShearReinforcement)
        Else
            ShearReinforcementHit = GetSpecificItem(Of Contract.IShearReinforcementList)(element)
            If ShearReinforcementHit IsNot Nothing Then
                _ShearReinforcement = New ShearReinforcementCut(ShearReinforcementHit, polystyrolFoamHIT, viewPort)
                Me.Add(_ShearReinforcement)
            End If
        End If


        Dim linksHit As Contract.ILinks = GetSpecificItem(Of Contract.ILinks)(element)
        If linksHit IsNot Nothing Then
            _linkCut = New LinkCut(linksHit, polystyrolFoamHIT, viewPort)
            Me.Add(_linkCut)
        End If
        'HIT-570
        If element.BaseInfo.Type.ToUpper().Contains("-ECK") Then
            'Index equal to is for right hand side support 
            If index = 1 Then
                ' For index 1, the second tension-bar child moves up by that bar's diameter (ds,
                ' or the greatest length diameter for list bars). For example, ds = 12 shifts
                ' child 1 by +12 in y. This needs at least two children.
                If _tensionBarsCut IsNot Nothing AndAlso _tensionBarsCut.Collection.Count > 1 Then
                    If tensionBarsHIT IsNot Nothing Then
                        _tensionBarsCut.Collection(index).Move(0, tensionBarsHIT.BarList(index).ds)
                    ElseIf tensionBarsHIT2 IsNot Nothing Then
                        _tensionBarsCut.Collection(index).Move(0, tensionBarsHIT2(index).GetGreatestLengthDiameter())
                    End If
                End If
            ElseIf index = 2 Then
                ' For index 2, index - 2 is 0, so the first child moves by minus the first bar's
                ' diameter (e.g. -12 for ds = 12). Any other index leaves the parts unchanged.
                If _tensionBarsCut IsNot Nothing AndAlso _tensionBarsCut.Collection.Count > 1 Then
                    If tensionBarsHIT IsNot Nothing Then
                        _tensionBarsCut.Collection(index - 2).Move(0, -tensionBarsHIT.BarList(index - 2).ds)
                    ElseIf tensionBarsHIT2 IsNot Nothing Then
                        _tensionBarsCut.Collection(index - 2).Move(0, -tensionBarsHIT2(index - 2).GetGreatestLengthDiameter())
                    End If
                End If
                ' Every shear child is shifted by the same negative first-bar diameter so it stays
                ' aligned with the moved bar. Nothing moves when neither tension-bar item exists.
                If _ShearReinforcement IsNot Nothing AndAlso _ShearReinforcement.Collection.Count > 0 Then
                    If ShearReinforcementHit2 IsNot Nothing Then
                        ' With the old contract, the loop count comes from the first shear group's
                        ' entries rather than from the number of children.
                        For i = 0 To ShearReinforcementHit2.ShearList(0).ShearList.Count - 1
                            If tensionBarsHIT IsNot Nothing Then
                                _ShearReinforcement.Collection(i).Move(0, -tensionBarsHIT.BarList(index - 2).ds)
                            ElseIf tensionBarsHIT2 IsNot Nothing Then
                                _ShearReinforcement.Collection(i).Move(0, -tensionBarsHIT2(index - 2).GetGreatestLengthDiameter())
                            End If
                        Next
                    ElseIf ShearReinforcementHit IsNot Nothing Then
                        For i = 0 To _ShearReinforcement.Collection.Count - 1
                            If tensionBarsHIT IsNot Nothing Then
                                _ShearReinforcement.Collection(i).Move(0, -tensionBarsHIT.BarList(index - 2).ds)
                            ElseIf tensionBarsHIT2 IsNot Nothing Then
                                _ShearReinforcement.Collection(i).Move(0, -tensionBarsHIT2(index - 2).GetGreatestLengthDiameter())
                            End If
                        Next
                    End If
                End If
            End If

        End If
    End Sub
    ''' <summary>
    ''' Returns the first item whose runtime type is compatible with T. When none matches it returns
    ''' T's default, which is Nothing for these interfaces. Any later matching items are ignored.
    ''' </summary>
    Private Function GetSpecificItem(Of T)(ByVal element As Contract.IGraphicElement) As T
        For i = 0 To element.Items.Count - 1
            If TypeOf element.Items.Item(i) Is T Then
                Return element.Items.Item(i)
            End If
        Next
        Return Nothing
    End Function
End Class
