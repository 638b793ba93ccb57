' Builds an XML export by walking the shared project's structure tree and copying each position
' and its result elements into a Movex object from the factory. GetXML refills that object on
' every call and then serializes it.
Imports SellaVia.Movex
Imports HIT.Project
Imports HIT.Contract
Imports SellaVia.Data
Public Class MovexService
    Implements IMovexService
    Private movex As IMovex
    Public Sub New()
        movex = MovexFactory.GetMovex()
    End Sub

    Public ReadOnly Property Name() As String Implements SellaVia.Common.IService.Name
        Get
            Return Me.GetType.Name
        End Get
    End Property
    Public Function GetXML() As String Implements IMovexService.GetXML
        FillMovex()
        Return movex.GetXML()
    End Function

    Private Sub FillMovex()
        Dim proj = HitData.GetInstance()
        ' Clearing first keeps repeated GetXML calls from piling up positions left over from
        ' earlier runs.
        movex.Clear()

        'Add all positions
        For Each element As StructureElement In proj.RootComponent.List
            AddHITPosition(element)
        Next
    End Sub

    Private Sub AddHITPosition(element As StructureElement)

        ' Components are containers and are walked depth-first, so positions reach the output in
        ' tree order; other element types are skipped.
        If TypeOf element Is StructureComponent Then

            Dim comp = DirectCast(element, StructureComponent)
            For Each elem1 As StructureElement In comp.List
                '//Rekurser Aufruf
                AddHITPosition(elem1)
            Next

        ElseIf TypeOf element Is StructurePosition Then
            Dim pos = DirectCast(element, HitPosition)
            'Das ist eine Position, das ist die Ausgangssituation wo wir unsere Items herbringen müssen.
            AddMovexPosition(pos)
        End If
    End Sub

    Public Sub AddMovexPosition(pos As HitPosition)
        Dim movexPosition = MovexFactory.GetNewMovexPosition(pos.Text)
        movex.Positions.Add(movexPosition)
        Dim lst = pos.Results.PosElementList
        For i = 0 To lst.Count - 1
            ' Quantity is the element count times the position count; for example, 3 per unit with
            ' a position count of 4 gives 12.
            Dim movexItem = MovexFactory.GetNewMovexItem(lst.Item(i).Type, lst.Item(i).ArticleNumber, (pos.Count * lst.Item(i).Count))
            movexPosition.Items.Add(movexItem)
        Next
    End Sub


End Class
