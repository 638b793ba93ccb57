' Builds cut-view graphics for shear reinforcement bars. The obsolete class assembles its pictures
' directly in its constructor. The factory module instead picks a cut-graphic class from the
' element's type and initializes it with the element's shear list and foam. In the direct path,
' each bar's parts are grouped into runs of consecutive parts with the same stainless-steel flag,
' and each run becomes one ShearReinforcement picture moved by the bar's offsets. The bar name
' then decides a horizontal alignment, and a mirrored bar in the list adds its own pictures, which
' are mirrored about the combined height.
Imports HIT.Contract
Imports SellaVia.ViewGraphic
Imports System.Text.RegularExpressions

''' <summary>
''' Builds all pictures inside the constructor from the shear list, while the factory builds its
''' graphic first and then passes the list to Init.
''' </summary>
<System.Obsolete("ShearReinforcementCutFactory verwenden")>
<Serializable()>
Public Class ShearReinforcementCut
    Inherits ShearReinforcementCutBase

    ''' <summary>
    ''' Entry 0 of the list is read without a check and serves as the main bar, so the list needs at
    ''' least one entry.
    ''' </summary>
    Public Sub New(ByVal shearReinforcements As IShearReinforcementList, ByVal poly As IPolystyrolFoam, ByVal viewPort As SellaVia.ViewGraphic.vp_Viewport)
        ' Ends true when any entry in the list is mirrored; the first mirrored entry stops the
        ' scan.
        Dim mirrored As Boolean = False
        For Each bogen As IShearReinforcement In shearReinforcements
            If bogen.Mirrored Then
                mirrored = True
                Exit For
            ElseIf mirrored Then
                Exit For
            End If
        Next
        Me.Viewport = viewPort
        Dim shear As IShearReinforcement = shearReinforcements(0)

        Dim _stainless As Boolean
        Dim startPartIndex As Integer = -1
        Dim stopPartIndex As Integer = -1
        ' Splits the parts into runs of consecutive equal stainless flags, one picture per run.
        ' For example, flags False, False, True, True, False give index ranges 0 to 1, 2 to 3 and
        ' 4 to 4. A run is closed when the flag changes.
        For i As Integer = 0 To shear.Part.Count - 1
            If startPartIndex < 0 Then
                startPartIndex = i
                _stainless = shear.Part(i).IsStainlessSteel
            Else
                If Not _stainless = shear.Part(i).IsStainlessSteel Then
                    stopPartIndex = i - 1
                    Dim partPic As New ShearReinforcement(shear, viewPort, startPartIndex, stopPartIndex)
                    MyBase.Add(partPic)
                    partPic.Move(shear.OffsetX, shear.OffsetY, 0)
                    _stainless = shear.Part(i).IsStainlessSteel
                    startPartIndex = i
                End If
            End If
        Next
        ' Closes the last run at the final part; with no parts both indices are still -1 here and
        ' one picture is built from them.
        stopPartIndex = shear.Part.Count - 1
        Dim sPic As New ShearReinforcement(shear, viewPort, startPartIndex, stopPartIndex)
        Me.Add(sPic)
        sPic.Move(shear.OffsetX, shear.OffsetY, 0)
        ' HIT-QS-12-HP-080-B
        Dim PattrenName = "^HIT-QS-(?<diameter>\d{1,2})-(?<JointWidth>HP|SP)-(?<angle>\d{2,3})-(?<variante>\p{Lu})"
        ' Reads diameter, joint width HP or SP, angle and a capital variant letter from the start
        ' of the name. If the name does not match, both group values are empty strings and the
        ' variant shift below is skipped.
        Dim regex As New Regex(PattrenName)
        Dim match As Match = regex.Match(shear.Name)
        Dim [variant] As String = match.Groups.Item("variante").Value.ToString()
        Dim JointWidth As String = match.Groups.Item("JointWidth").Value.ToString()

        If [variant].Equals("B") Or [variant].Equals("E") Or [variant].Equals("F") Then
            For i = 0 To Collection.Count - 1
                Dim sPicx As SellaVia.ViewGraphic.vp_ViewBase = Collection(i)
                ' Half the joint (80 for HP, else 120) plus the absolute X offset is taken from
                ' the picture's width, and the picture moves by 155 minus the rest. For example,
                ' HP, width 300 and OffsetX -20 give 300 - (20 + 40) = 240, so the picture moves
                ' by -85.
                Dim joint As Integer = IIf(JointWidth.Equals("HP"), 80, 120)
                Dim widthToRight As Double = sPicx.Bounds.Width - (Math.Abs(shear.OffsetX) + joint / 2)
                Dim moveTo As Double = 155 - widthToRight
                sPicx.Move(moveTo, 0)
            Next
        End If


        If mirrored Then
            ' Marks where the mirrored bar's pictures will start in Collection, so only those get
            ' mirrored and moved below.
            Dim count As Integer = Collection.Count
            startPartIndex = -1
            stopPartIndex = -1
            Me.Reset()
            ' Starts from the height of the main bar's pictures and grows to cover the mirrored
            ' bar's pictures once they are added.
            Dim yMax As Double = Me.Bounds.Height
            For Each shearx As IShearReinforcement In shearReinforcements
                If shearx.Mirrored Then
                    ' Same run split as for the main bar; startPartIndex was reset to -1 above, so
                    ' the first part opens a run.
                    For i As Integer = 0 To shearx.Part.Count - 1
                        If startPartIndex < 0 Then
                            startPartIndex = i
                            _stainless = shearx.Part(i).IsStainlessSteel
                        Else
                            If Not _stainless = shearx.Part(i).IsStainlessSteel Then
                                stopPartIndex = i - 1
                                Dim partPic As New ShearReinforcement(shearx, viewPort, startPartIndex, stopPartIndex)
                                MyBase.Add(partPic)
                                partPic.Move(shearx.OffsetX, shearx.OffsetY, 0)
                                _stainless = shearx.Part(i).IsStainlessSteel
                                startPartIndex = i
                            End If
                        End If
                    Next
                    stopPartIndex = shearx.Part.Count - 1
                    Dim lastPartPic As New ShearReinforcement(shearx, viewPort, startPartIndex, stopPartIndex)
                    MyBase.Add(lastPartPic)
                    lastPartPic.Move(shearx.OffsetX, shearx.OffsetY, 0)
                    Reset()
                    yMax = Math.Max(yMax, Me.Bounds.Height)

                    ' For names with HP or SP outside variants B, E and F, each new picture is
                    ' moved back by the Y offset and mirrored about the point (0, yMax). It is
                    ' then moved by -yMax, shifted in X by -2 times OffsetX minus the total width,
                    ' and shifted in Y by the offset minus the diameter.
                    If Not ([variant].Equals("B") Or [variant].Equals("E") Or [variant].Equals("F")) AndAlso (shearx.Name.Contains("HP") Or shearx.Name.Contains("SP")) Then
                        Dim mi As New vp_Point(0, yMax)
                        For i = count To Collection.Count - 1
                            Dim sPicx As SellaVia.ViewGraphic.vp_ViewBase = Collection(i)
                            sPicx.Move(0, -shearx.OffsetY, 0)
                            sPicx.Mirror(mi, 0)
                            sPicx.Move(0, -yMax)
                            sPicx.Move(-2 * shearx.OffsetX - Me.Bounds.Width, shearx.OffsetY - shearx.Diameter, 0)
                        Next
                    Else
                        ' Otherwise the pictures are mirrored and moved by -yMax the same way.
                        ' When the name yielded a joint width, they are also aligned with the
                        ' formula used for variants B, E and F.
                        Dim mi As New vp_Point(0, yMax)
                        For i = count To Collection.Count - 1
                            Dim sPicx As SellaVia.ViewGraphic.vp_ViewBase = Collection(i)
                            sPicx.Mirror(mi, 0)
                            sPicx.Move(0, -yMax)
                            If JointWidth = "" Then Continue For
                            Dim joint As Integer = IIf(JointWidth.Equals("HP"), 80, 120)
                            Dim widthToRight As Double = sPicx.Bounds.Width - (Math.Abs(shearx.OffsetX) + joint / 2)
                            Dim moveTo As Double = 155 - widthToRight
                            sPicx.Move(moveTo, 0)
                        Next
                    End If
                    ' Only the first mirrored entry is drawn, because the constructor returns
                    ' right after it.
                    mirrored = False
                    Exit Sub
                ElseIf Not mirrored Then
                    Exit Sub
                End If
            Next
        End If

    End Sub

End Class

Friend Class MaterialVector2D

    Public Sub New()

    End Sub


End Class

Public Module ShearReinforcementCutFactory

    ''' <summary>
    ''' Elements still holding the old shear list type raise NotSupportedException. Nothing is
    ''' returned when the shear list is missing or empty, or when no graphic class fits the element.
    ''' Otherwise the chosen graphic gets the list and the foam, which is Nothing when the element
    ''' holds no foam item.
    ''' </summary>
    Public Function GetShearReinforcement(element As IGraphicElement, viewPort As vp_Viewport) As vp_PartPicture
        If ContainsOldShearReinforcementList(element) Then Throw New NotSupportedException("Alte Datenhaltung von Hit-Querkraftstäben sollte nicht mehr unterstützt werden.")
        Dim polystyrol As IPolystyrolFoam = Nothing
        polystyrol = GetSpecificItem(Of IPolystyrolFoam)(element)
        Dim shears As IShearReinforcementList = GetSpecificItem(Of IShearReinforcementList)(element)

        If Not Object.ReferenceEquals(shears, Nothing) AndAlso shears.Count > 0 Then
            Dim vector = GetCutGraphic(element, viewPort)
            If vector Is Nothing Then Return Nothing
            vector.Init(shears, polystyrol)
            Return vector
        Else
            Return Nothing
        End If

    End Function

    ''' <summary>
    ''' For an IHit2Element, main types MVX, ZVX, ZDX and DVL get ShearReinforcementCutHit2 and all
    ''' others the legacy class. For an IHTElement, only main type HT gets
    ''' ShearReinforcementCutHit2. The IHit2Element test runs first, so it decides for objects
    ''' matching both. A missing element or any other type yields Nothing.
    ''' </summary>
    Private Function GetCutGraphic(element As IGraphicElement, viewPort As vp_Viewport) As ShearReinforcementCutBase
        If Not Object.ReferenceEquals(element.BaseInfo.Element, Nothing) Then
            If GetType(IHit2Element).IsAssignableFrom(element.BaseInfo.Element.GetType) Then
                Dim mainTypeHit2 As String = CType(CType(element.BaseInfo.Element, IHit2Element), IHitElement).MainType
                Select Case mainTypeHit2
                    Case "MVX", "ZVX", "ZDX", "DVL"
                        Return New ShearReinforcementCutHit2(viewPort)
                    Case Else
                        Return New ShearReinforcementCutHit2Legacy(viewPort)
                End Select
            ElseIf GetType(IHTElement).IsAssignableFrom(element.BaseInfo.Element.GetType) Then
                Dim mainTypeHt As String = CType(CType(element.BaseInfo.Element, IHTElement), IHitElement).MainType
                Select Case mainTypeHt
                    Case "HT"
                        Return New ShearReinforcementCutHit2(viewPort)
                    Case Else
                        Return Nothing
                End Select
            End If
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' True when any item of the element is of the old contract type.
    ''' </summary>
    Public Function ContainsOldShearReinforcementList(element As IGraphicElement) As Boolean
        Return Not Object.ReferenceEquals(GetSpecificItem(Of HIT.Contract.Old.IShearReinforcements)(element), Nothing)
    End Function

    ''' <summary>
    ''' Returns the first item of type T in list order, so later items of that type are ignored.
    ''' When there is none it returns Nothing, the default of T.
    ''' </summary>
    Private Function GetSpecificItem(Of T)(element As IGraphicElement) As T

        For i As Integer = 0 To element.Items.Count - 1
            If TypeOf element.Items(i) Is T Then
                Return CType(element.Items(i), T)
            End If
        Next
        Return Nothing
    End Function

End Module


''' <summary>
''' Reuses the legacy routine under the Hit1 name; both constructors only forward to the base class.
''' </summary>
<Obsolete("Basiert auf der Grafikroutine von ShearReinforcementCutHit2Legacy")>
Public Class ShearReinforcementCutHit1
    Inherits ShearReinforcementCutHit2Legacy

    Public Sub New()
        MyBase.New
    End Sub

    Public Sub New(ByVal viewPort As vp_Viewport)
        MyBase.New(viewPort)
    End Sub

End Class
