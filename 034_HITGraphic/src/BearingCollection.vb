' Keeps a vertical stack of BearingSituation graphics for the bearing of a HitPosition, one per
' support side and direction tag ("L" or "B"). Init clears the stack and rebuilds it from the
' position's slab geometry and bearing. Modify reads a change description string and then clears,
' removes or adds situations and restacks them. bearingPartsConsist asks the bearing model whether
' a side and tag are used, and collectionConsists asks whether a graphic for them already exists;
' together they decide each add and remove. pos, geodata and bearing are cached by Init, so Init
' must run before Modify does anything.
Imports HIT.Project
Imports SellaVia.ViewGraphic
Imports FentaVan.Extensions

Public Class BearingCollection
    Inherits vp_PartPicture
    Implements IHITGraphic

    Private pos As HitPosition = Nothing
    Private geodata As IGeoData
    Private bearing As HitBearingBase
    ''' <summary>
    ''' Vertical spacing between stacked situations: the item at index k sits k * 1.5 below the
    ''' first, so index 2 sits at 3.0.
    ''' </summary>
    Private Const yMove As Double = 1.5
    Private ReadOnly m_serviceContainer As IServiceProvider

    Public Sub New(serviceContainer As IServiceProvider, ByVal _Viewport As vp_Viewport)
        MyBase.New(_Viewport)
        ' Handed to every BearingSituation created in addItem.
        m_serviceContainer = serviceContainer.ThrowIfNull("serviceContainer")
    End Sub

    Public Overloads Sub Init(position As HitPosition) Implements IHITGraphic.Init
        ' Rebuilds from scratch. Situations are added only when the geometry is a
        ' Case2SlabGeometrie and a bearing component exists; otherwise the collection stays empty.
        Me.Clear()
        pos = position
        geodata = pos.Geometry.GetComponent(Of CaseSlabGeomerie)()
        bearing = pos.Bearing.GetComponent(Of HitBearingBase)()
        If TypeOf (geodata) Is Case2SlabGeometrie AndAlso bearing IsNot Nothing Then
            ' One-piece bearings use the single OnePieceSupport side. Any other Piece value adds
            ' one situation per side and tag that the bearing's part lists actually use.
            Select Case bearing.Piece
                Case BearingPieceType.onepiece
                    ' Case 3 supported left gets a left "L" and a right "B" item. Cases 4 and 5
                    ' get both tags on the same side. All other geometries get a single "L" item.
                    If TypeOf (geodata) Is Case3SlabGeometrie AndAlso bearing.OnePieceSupport = SupportType.left Then
                        addItem(pos, SupportType.left, "L")
                        addItem(pos, SupportType.right, "B")
                    ElseIf TypeOf (geodata) Is Case4SlabGeometrie OrElse TypeOf (geodata) Is Case5SlabGeometrie Then
                        addItem(pos, bearing.OnePieceSupport, "L")
                        addItem(pos, bearing.OnePieceSupport, "B")
                    Else
                        addItem(pos, bearing.OnePieceSupport, "L")
                    End If
                Case Else
                    ' This order fixes the stacking order: left L, right L, left B, right B.
                    If bearingPartsConsist(SupportType.left) Then addItem(pos, SupportType.left, "L")
                    If bearingPartsConsist(SupportType.right) Then addItem(pos, SupportType.right, "L")
                    If bearingPartsConsist(SupportType.left, "B") Then addItem(pos, SupportType.left, "B")
                    If bearingPartsConsist(SupportType.right, "B") Then addItem(pos, SupportType.right, "B")
            End Select
        End If
    End Sub

    Public Overloads Sub InitPrinting(specification As String) Implements IHITGraphic.InitPrinting

    End Sub

    ''' <summary>
    ''' Updates incrementally from substrings of changedProperty. ".Piece" always clears first, and
    ''' "Support" or ".Piece" rebuilds one-piece items. For multipiece bearings, "Remove", "Add" and
    ''' "Support" drive the removes and adds, but only when the text also contains "Bearing" or
    ''' ".Piece". Nothing happens unless Init left a Case2SlabGeometrie and a bearing.
    ''' </summary>
    Public Overloads Sub Modify(ByVal changedProperty As String) Implements IHITGraphic.Modify
        Dim bearing2 As Case2SlabGeometrie
        Dim i As Integer
        Dim situation As BearingSituation


        If TypeOf (geodata) Is Case2SlabGeometrie AndAlso bearing IsNot Nothing Then
            If changedProperty.Contains(".Piece") Then Me.Clear()
            Select Case bearing.Piece
                Case BearingPieceType.onepiece
                    ' One-piece items are recreated wholesale rather than compared, so the Clear
                    ' before the adds keeps duplicates out.
                    If changedProperty.Contains("Support") OrElse changedProperty.Contains(".Piece") Then
                        Me.Clear()
                        If TypeOf (geodata) Is Case3SlabGeometrie Then
                            If bearing.OnePieceSupport = SupportType.left Then
                                If Not collectionConsists(SupportType.left) Then addItem(pos, SupportType.left, "L")
                                If Not collectionConsists(SupportType.right, "B") Then addItem(pos, SupportType.right, "B")
                            Else
                                addItem(pos, bearing.OnePieceSupport, "L")
                            End If
                        ElseIf TypeOf (geodata) Is Case4SlabGeometrie OrElse TypeOf (geodata) Is Case5SlabGeometrie Then
                            addItem(pos, bearing.OnePieceSupport, "L")
                            addItem(pos, bearing.OnePieceSupport, "B")
                        Else ' Case 1, Case 6
                            addItem(pos, bearing.OnePieceSupport, "L")
                        End If
                    End If
                Case BearingPieceType.Multipiece
                    If changedProperty.Contains("Bearing") OrElse changedProperty.Contains(".Piece") Then
                        ' Drops graphics whose side and tag the bearing no longer uses. The
                        ' collectionConsists check skips removal for items that are not present.
                        If changedProperty.Contains("Remove") OrElse changedProperty.Contains("Support") OrElse changedProperty.Contains(".Piece") Then
                            If Not bearingPartsConsist(SupportType.left) AndAlso collectionConsists(SupportType.left) Then removeItem(SupportType.left)
                            If Not bearingPartsConsist(SupportType.left, "B") AndAlso collectionConsists(SupportType.left, "B") Then removeItem(SupportType.left, "B")
                            If Not bearingPartsConsist(SupportType.right) AndAlso collectionConsists(SupportType.right) Then removeItem(SupportType.right)
                            If Not bearingPartsConsist(SupportType.right, "B") AndAlso collectionConsists(SupportType.right, "B") Then removeItem(SupportType.right, "B")
                        End If
                        ' Adds graphics for newly used sides. New items are appended at the end,
                        ' so their order can differ from Init's; refreshPositions then restacks
                        ' everything by index.
                        If changedProperty.Contains("Add") OrElse changedProperty.Contains("Support") OrElse changedProperty.Contains(".Piece") Then
                            If bearingPartsConsist(SupportType.right, "B") AndAlso Not collectionConsists(SupportType.right, "B") Then addItem(pos, SupportType.right, "B")
                            If bearingPartsConsist(SupportType.right) AndAlso Not collectionConsists(SupportType.right) Then addItem(pos, SupportType.right, "L")
                            If bearingPartsConsist(SupportType.left, "B") AndAlso Not collectionConsists(SupportType.left, "B") Then addItem(pos, SupportType.left, "B")
                            If bearingPartsConsist(SupportType.left) AndAlso Not collectionConsists(SupportType.left) Then addItem(pos, SupportType.left, "L")
                        End If
                        refreshPositions()
                    End If
            End Select
            ' Geometry or support changes that are not bearing edits are passed to every
            ' situation. Each one is then offset by its running count of non-null items times
            ' yMove, the same spacing addItem uses.
            If Not changedProperty.Contains("Bearing") Then
                If changedProperty.Contains("Geometrie") OrElse changedProperty.Contains("Support") Then
                    bearing2 = CType(geodata, Case2SlabGeometrie)
                    i = 0
                    For Each situation In Me.Collection
                        If situation IsNot Nothing Then
                            situation.Modify(changedProperty)
                            situation.Move(0, i * yMove)
                            i += 1
                        End If
                    Next
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Creates a situation for one side and tag, adds it, initialises it from the position, and
    ''' shifts it down by (Count - 1) * yMove. Count is read after the add, so the fourth item added
    ''' moves by 3 * 1.5 = 4.5.
    ''' </summary>
    Private Function addItem(ByRef position As HitPosition, supportType As SupportType, ByVal prop As String) As BearingSituation
        Dim item As New BearingSituation(m_serviceContainer, Viewport, supportType, prop)
        Me.Add(item)
        item.Init(position)
        item.Move(0, (Collection.Count - 1) * yMove)
        Return item
    End Function

    ''' <summary>
    ''' Tells whether the bearing model uses a side in a direction. "L"/"X" in either case reads
    ''' XBearingParts; "B"/"Y" reads YBearingParts, but only on a HitBearingCase3. Any other tag, a
    ''' missing or empty list, or a Piece value other than onepiece or Multipiece gives False.
    ''' </summary>
    Private Function bearingPartsConsist(ByVal supporttype As SupportType, Optional direction As String = "L") As Boolean 'heißt: ist die Supportart empfangs- oder absenderseitig eingebunden
        Dim parts As BearingPartList
        If bearing IsNot Nothing Then
            Select Case bearing.Piece
                Case BearingPieceType.onepiece
                    ' A one-piece HitBearingCase3 supported left reports True for every side and
                    ' tag, matching Init's pair of a left L and a right B.
                    If TypeOf (bearing) Is HitBearingCase3 AndAlso bearing.OnePieceSupport = SupportType.left Then
                        Return True
                    Else
                        Return bearing.OnePieceSupport = supporttype
                    End If
                Case BearingPieceType.Multipiece
                    Select Case direction
                        Case "L", "l", "X", "x"
                            parts = bearing.XBearingParts
                        Case "B", "b", "Y", "y"
                            If TypeOf (bearing) Is HitBearingCase3 Then
                                parts = CType(bearing, HitBearingCase3).YBearingParts
                            End If
                    End Select
                    If parts IsNot Nothing AndAlso parts.Count > 0 Then
                        For Index = 0 To parts.Count - 1
                            If parts(Index).Support = supporttype Then
                                Return True
                            End If
                        Next
                    End If
            End Select
        End If
        Return False
    End Function

    ''' <summary>
    ''' Looks for an existing situation with the same side and the same tag string. The tag is
    ''' compared literally here, while bearingPartsConsist also accepts lowercase and X/Y.
    ''' </summary>
    Public Function collectionConsists(ByVal supporttype As SupportType, Optional direction As String = "L") As Boolean ' gibt es die Situation schon
        Dim situation As BearingSituation
        For Each situation In Me.Collection
            If situation.BearingSupportType = supporttype AndAlso situation.Proper = direction Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Walks the collection by index and removes situations that match the side and tag, skipping
    ''' entries that are not BearingSituation.
    ''' </summary>
    Public Sub removeItem(ByVal supporttype As SupportType, Optional direction As String = "L")
        Dim Index As Integer = 0
        Do While Index < Me.Collection.Count
            If TypeOf (Me.Collection(Index)) Is BearingSituation Then
                Dim sit As BearingSituation = Me.Collection(Index)
                If sit.BearingSupportType = supporttype AndAlso sit.Proper = direction Then
                    Me.Collection.Remove(sit)
                    sit = Nothing
                End If
            End If
            Index += 1
        Loop
    End Sub

    ''' <summary>
    ''' Restacks the items. Each situation is first moved up by its current Bounds.Y so its top sits
    ''' at 0, then moved down by its index times yMove; for example, the item at index 2 ends at
    ''' 3.0. IndexOf assumes each situation appears only once.
    ''' </summary>
    Private Sub refreshPositions()
        For Each situation As BearingSituation In Me.Collection
            If situation IsNot Nothing Then
                situation.Move(0, -CDbl(situation.Bounds.Y))
                situation.Move(0, CDbl(Me.Collection.IndexOf(situation)) * yMove)
            End If
        Next
    End Sub

End Class
