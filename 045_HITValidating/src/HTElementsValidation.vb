' Checks where HT element tapes sit along X and Y, both against the bearing parts and against each
' other. Each check turns parts into millimetre intervals by walking a running offset. Bearing
' parts add their x0 gap and then their length l. Tapes add their Margin, measured to the tape
' centre, and take a width of 100 for HP insulating width, otherwise 150. The three check
' functions read only m_position, which the constructor sets, so they need no call order. Init
' only fills Geo from the view controller.
Imports HIT.Project
Imports HIT.Contract
Imports SellaVia.Common
Imports SellaVia.Measurement
Imports HIT.Project.Contracts
Imports FentaVan.Extensions
Public Class HTElementsValidation
    Private Geo As Geomentry
    Private polygon() As System.Drawing.PointF
    Private ReadOnly m_serviceContainer As IServiceProvider
    ''' <summary>
    ''' Required: the constructor throws ArgumentException when the service provider does not supply
    ''' it.
    ''' </summary>
    Protected ReadOnly m_hitSelection As HIT.Contract.IHitSelection
    Private m_position As HitPosition


    Public Sub New(ByVal serviceContainer As IServiceProvider, ByVal position As HitPosition)
        Me.m_serviceContainer = serviceContainer.ThrowIfNull("serviceContainer")
        m_hitSelection = serviceContainer.GetService(Of HIT.Contract.IHitSelection)()
        If m_hitSelection Is Nothing Then Throw New ArgumentException("HitSelection is null")

        m_position = position

    End Sub

    ''' <summary>
    ''' Takes geometry from the view controller's model if one is registered, and otherwise leaves
    ''' Geo untouched; the check functions below do not read Geo.
    ''' </summary>
    Public Sub Init()

        Dim viewController = m_serviceContainer.GetService(Of IViewController)()
        If viewController IsNot Nothing Then

            ' CType throws if the model is not a HitPosition, rather than yielding Nothing.
            Dim viewPosition = CType(viewController.Model, HitPosition)

            If viewPosition IsNot Nothing Then
                Geo = viewPosition.Geometry
            End If
        End If


    End Sub


    ''' <summary>
    ''' Returns every bearing-part/tape pair whose intervals overlap, X pairs first and then Y
    ''' pairs; Y is checked only when the bearing has a HitBearingCase3 component.
    ''' </summary>
    Public Function CheckHTElementCutsBearing() As List(Of CuttingPoint)

        Dim HTCuttingPoints As New List(Of CuttingPoint)

        Dim IPE = CType(m_position.Bearing.GetComponent(Of HitBearingBase)(), HitBearingBase)
        Dim specialElements = m_position.SpecialElements


        Dim OffsetXBearing As Double = 0
        Dim BearingListX As New List(Of Area)
        For i As Integer = 0 To IPE.XBearingParts.Count - 1
            ' x0 is the gap after the previous part's end, e.g. x0 0, l 1000 then x0 200, l 500
            ' give [0,1000] and [1200,1700].
            OffsetXBearing = OffsetXBearing + IPE.XBearingParts(i).x0(Linear.mm)

            BearingListX.Add(New Area With {.StartArea = OffsetXBearing, .EndArea = (OffsetXBearing + IPE.XBearingParts(i).l(Linear.mm)), .PartIndex = i})

            OffsetXBearing = OffsetXBearing + IPE.XBearingParts(i).l(Linear.mm)
        Next
        OffsetXBearing = 0
        Dim TapeListX As New List(Of Area)
        For i As Integer = 0 To specialElements.HTElements.XHTElementsParts.Count - 1
            Dim tapeWidthX As Double = IIf(m_position.GeneralStatements.InsulatingWidth.Equals(EInsulatingWidth.HP), 100, 150)

            ' Margin runs from the previous tape's centre (or 0) to this tape's centre, e.g. width
            ' 100 with margins 300 then 200 gives [250,350] and [450,550].
            OffsetXBearing = OffsetXBearing + specialElements.HTElements.XHTElementsParts(i).Margin(Linear.mm) - tapeWidthX / 2


            TapeListX.Add(New Area With {.StartArea = OffsetXBearing, .EndArea = OffsetXBearing + tapeWidthX, .PartIndex = i})
            ' Leaves the offset at this tape's centre, so the next Margin is measured from here.
            OffsetXBearing = OffsetXBearing + tapeWidthX / 2

        Next

        'Vergleich für Kollision

        For i As Integer = 0 To BearingListX.Count - 1

            For k As Integer = 0 To TapeListX.Count - 1

                ' Counts a cut only when the overlap goes beyond the 1 mm and 0.1 mm tolerances.
                ' Tape [950,1050] against bearing [0,1000] is a cut, while tape [1000,1100] only
                ' touches the bearing and is not.
                If (TapeListX(k).EndArea > (BearingListX(i).StartArea + 1) And (TapeListX(k).StartArea + 0.1) < BearingListX(i).EndArea) Or (TapeListX(k).StartArea < (BearingListX(i).EndArea - 1) And (TapeListX(k).EndArea - 0.1) > BearingListX(i).StartArea) Then

                    HTCuttingPoints.Add(New CuttingPoint With {.Direction = CuttingPoint.EDirection.X, .BearingPart = BearingListX(i).PartIndex, .HTPart = TapeListX(k).PartIndex})


                End If

            Next


        Next

        Dim OffsetYBearing As Double = 0
        Dim columYBearingList As New List(Of Area)

        Dim BearingBaseCase3 As HitBearingCase3 = CType(m_position.Bearing.GetComponent(Of HitBearingCase3)(), HitBearingCase3)

        ' Without a HitBearingCase3 component there are no Y bearing parts, so only the X results
        ' are returned.
        If BearingBaseCase3 Is Nothing Then
            Return HTCuttingPoints
        End If

        For i As Integer = 0 To BearingBaseCase3.YBearingParts.Count - 1
            OffsetYBearing = OffsetYBearing + BearingBaseCase3.YBearingParts(i).x0(Linear.mm)

            columYBearingList.Add(New Area With {.StartArea = OffsetYBearing, .EndArea = (OffsetYBearing + BearingBaseCase3.YBearingParts(i).l(Linear.mm)), .PartIndex = i})

            OffsetYBearing = OffsetYBearing + BearingBaseCase3.YBearingParts(i).l(Linear.mm)
        Next
        OffsetYBearing = 0
        Dim TapeListY As New List(Of Area)
        For i As Integer = 0 To specialElements.HTElements.YHTElementsParts.Count - 1
            Dim tapeWidthY As Double = IIf(m_position.GeneralStatements.InsulatingWidth.Equals(EInsulatingWidth.HP), 100, 150)


            OffsetYBearing = OffsetYBearing + specialElements.HTElements.YHTElementsParts(i).Margin(Linear.mm) - tapeWidthY / 2

            TapeListY.Add(New Area With {.StartArea = OffsetYBearing, .EndArea = OffsetYBearing + tapeWidthY, .PartIndex = i})
            OffsetYBearing = OffsetYBearing + tapeWidthY / 2

        Next
        'Vergleich für Kollision

        For i As Integer = 0 To columYBearingList.Count - 1

            For k As Integer = 0 To TapeListY.Count - 1

                If (TapeListY(k).EndArea > (columYBearingList(i).StartArea + 1) And (TapeListY(k).StartArea + 0.1) < columYBearingList(i).EndArea) Or (TapeListY(k).StartArea < (columYBearingList(i).EndArea - 1) And (TapeListY(k).EndArea - 0.1) > columYBearingList(i).StartArea) Then

                    HTCuttingPoints.Add(New CuttingPoint With {.Direction = CuttingPoint.EDirection.Y, .BearingPart = columYBearingList(i).PartIndex, .HTPart = TapeListY(k).PartIndex})

                End If

            Next


        Next

        Return HTCuttingPoints

    End Function


    ''' <summary>
    ''' Compares X tapes pairwise, each unordered pair once (k from i+1), and returns overlapping
    ''' pairs with the first tape's index in BearingPart. Y tapes are not compared.
    ''' </summary>
    Public Function CheckHTElementCutPoints() As List(Of CuttingPoint)

        Dim specialElements = m_position.SpecialElements

        Dim HTCuttingPoints As New List(Of CuttingPoint)

        Dim OffsetXBearing As Double = 0
        Dim TapesListX As New List(Of Area)
        For i As Integer = 0 To specialElements.HTElements.XHTElementsParts.Count - 1
            Dim tapeWidthX As Double = IIf(m_position.GeneralStatements.InsulatingWidth.Equals(EInsulatingWidth.HP), 100, 150)

            OffsetXBearing = OffsetXBearing + specialElements.HTElements.XHTElementsParts(i).Margin(Linear.mm) - tapeWidthX / 2


            TapesListX.Add(New Area With {.StartArea = OffsetXBearing, .EndArea = OffsetXBearing + tapeWidthX, .PartIndex = i})
            OffsetXBearing = OffsetXBearing + tapeWidthX / 2

        Next

        'Vergleich für Kollision

        For i As Integer = 0 To TapesListX.Count - 1

            For k As Integer = (i + 1) To TapesListX.Count - 1
                If k = i Then
                    Continue For
                End If

                ' Uses the 1 mm tolerance only, with no 0.1 margin. With width 150 and margins 300
                ' then 100, the tapes are [225,375] and [325,475]; they overlap by 50 and are
                ' recorded.
                If (TapesListX(k).EndArea > (TapesListX(i).StartArea + 1) And (TapesListX(k).StartArea) < TapesListX(i).EndArea) Or (TapesListX(k).StartArea < (TapesListX(i).EndArea - 1) And (TapesListX(k).EndArea) > TapesListX(i).StartArea) Then

                    HTCuttingPoints.Add(New CuttingPoint With {.Direction = CuttingPoint.EDirection.X, .BearingPart = TapesListX(i).PartIndex, .HTPart = TapesListX(k).PartIndex})


                End If

            Next


        Next

        Return HTCuttingPoints

    End Function


    ''' <summary>
    ''' Flags an axis when the distance from the first tape centre to the last exceeds 2200 mm (HP)
    ''' or 2300 mm. It checks only one-piece bearings with at least two tapes on that axis.
    ''' </summary>
    Public Function CheckOuterHTElementsDifferenceExceeded() As DirectionExceeded

        Dim IPE = CType(m_position.Bearing.GetComponent(Of HitBearingBase)(), HitBearingBase)
        Dim specialElements = m_position.SpecialElements
        Dim DistancesXSumme As Double = 0
        Dim DistancesXFirst As Double = 0

        Dim DistancesYSumme As Double = 0
        Dim DistancesYFirst As Double = 0

        Dim xExceeded = False
        Dim yExceeded = False

        Dim width As Double = IIf(m_position.GeneralStatements.InsulatingWidth = EInsulatingWidth.HP, 2200, 2300)

        If IPE.Piece.Equals(BearingPieceType.OnePiece) And Not specialElements.HTElements.XHTElementsParts.Count <= 1 Then

            DistancesXFirst = specialElements.HTElements.XHTElementsParts.First.Margin(Linear.mm)
            For i = 0 To specialElements.HTElements.XHTElementsParts.Count - 1
                DistancesXSumme = DistancesXSumme + specialElements.HTElements.XHTElementsParts(i).Margin(Linear.mm)
            Next

            ' The sum of all margins minus the first margin is the centre-to-centre span. Margins
            ' 400, 1200 and 1100 give 2300, which is exceeded for HP (2200) but not otherwise (not
            ' greater than 2300).
            xExceeded = If(DistancesXSumme - DistancesXFirst > width, True, False)

        End If
        DistancesXSumme = 0

        If IPE.Piece.Equals(BearingPieceType.OnePiece) And Not specialElements.HTElements.YHTElementsParts.Count <= 1 Then
            DistancesYFirst = specialElements.HTElements.YHTElementsParts.First.Margin(Linear.mm)

            For i As Integer = 0 To specialElements.HTElements.YHTElementsParts.Count - 1
                DistancesYSumme = DistancesYSumme + specialElements.HTElements.YHTElementsParts(i).Margin(Linear.mm)
            Next

            yExceeded = If(DistancesYSumme - DistancesYFirst > width, True, False)

        End If
        Return New DirectionExceeded With {.XDirectionExceeded = xExceeded, .YDirectionExceeded = yExceeded}

    End Function

End Class
