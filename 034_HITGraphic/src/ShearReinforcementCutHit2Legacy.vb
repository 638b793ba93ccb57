' Builds the cut drawing of shear reinforcement bars with the arc pieces only. The first
' unmirrored bar is split into runs of parts sharing one IsStainlessSteel flag, and each run is
' drawn as a ShearReinforcement piece moved by the bar's offsets. The bar name is parsed for
' variant and joint width, and these decide a horizontal shift of those pieces. If any bar is
' mirrored, the first mirrored bar is split the same way. Its pieces, appended after the existing
' ones, are then mirrored and placed by one of three rules chosen from the variant and the name.
Imports SellaVia.ViewGraphic
Imports HIT.Contract

''' <summary>
''' Legacy-HIT2ShearReinforcementCut (befor 2025-08-28)
''' </summary>
Public Class ShearReinforcementCutHit2Legacy
    Inherits ShearReinforcementCutBase

#Region "Construktor"

    Public Sub New()

        MyBase.New
    End Sub

    Public Sub New(viewPort As vp_Viewport)

        MyBase.New(viewPort)
    End Sub

#End Region

    Public Overrides Sub Init(shearReinforcements As IShearReinforcementList, poly As IPolystyrolFoam)

        MyBase.Init(shearReinforcements, poly)

        Dim bool As Boolean = shearReinforcements.Any(Function(b) b.Mirrored)

        Dim bar As IShearReinforcement
        With shearReinforcements
            bar = .First(Function(b) Not b.Mirrored)
        End With

        Dim startIndex As Integer = -1
        Dim endIndex As Integer = -1
        Dim isSteel As Boolean
        ' A run closes only when the flag changes, at idx - 1, and the run still open is added
        ' after the loop. Flags false, false, true give runs 0–1 and 2–2.
        For idx As Integer = 0 To bar.Part.Count - 1
            'first part
            If startIndex < 0 Then
                startIndex = idx
                isSteel = bar.Part(idx).IsStainlessSteel
            ElseIf isSteel <> bar.Part(idx).IsStainlessSteel Then
                endIndex = idx - 1

                Dim rightBar As New ShearReinforcement(bar, Viewport, startIndex, endIndex)
                MyBase.Add(rightBar)
                rightBar.Move(bar.OffsetX, bar.OffsetY)

                isSteel = bar.Part(idx).IsStainlessSteel
                startIndex = idx
            End If
        Next

        'last part
        endIndex = bar.Part.Count - 1
        Dim leftBar As ShearReinforcement = New ShearReinforcement(bar, Viewport, startIndex, endIndex)
        MyBase.Add(leftBar)
        leftBar.Move(bar.OffsetX, bar.OffsetY)

        ' For a name that does not match, both groups are empty, so Variante is none of B, E or F
        ' and JointWidth is empty.
        Dim regex1 As String = "^HIT-QS-(?<diameter>\d{1,2})-(?<JointWidth>HP|SP)-(?<angle>\d{2,3})-(?<variante>\p{Lu})"
        Dim myRegex1 As New System.Text.RegularExpressions.Regex(regex1)
        Dim myMatch1 As System.Text.RegularExpressions.Match = myRegex1.Match(bar.Name)

        Dim Variante As String = myMatch1.Groups("variante").Value.ToString
        Dim JointWidth As String = myMatch1.Groups("JointWidth").Value.ToString

        ' For variants B, E and F, except the two names listed, every piece drawn so far is moved
        ' by 155 - Right. With width 300, OffsetX 20 and HP, JointW is 80, Right = 300 - 60 = 240
        ' and delta = -85.
        If Variante.Equals("B") Or Variante.Equals("E") Or Variante.Equals("F") Then
            If bar.Name <> "HIT-QS-12-HP-45-E" And bar.Name <> "HIT-QS-12-SP-37.5-E" Then

                For i As Integer = 0 To Collection.Count - 1
                    Dim Picture As vp_ViewBase = Collection(i)
                    Dim JointW As Integer = IIf(JointWidth.Equals("HP"), 80, 120)
                    Dim Right As Double = Picture.Bounds.Width - (Math.Abs(bar.OffsetX) + JointW / 2)
                    Dim delta As Double = 155 - Right
                    Picture.Move(delta, 0)
                Next

            End If
        End If

        'second part
        If bool Then
            ' Only pieces at index count and above, which belong to the mirrored bar, are
            ' transformed below.
            Dim count = Collection.Count
            startIndex = -1
            endIndex = -1
            Reset()

            Dim height As Double = MyBase.Bounds.Height


            ' Only the first mirrored bar is drawn; Exit For follows it.
            For Each bar In shearReinforcements
                If bar.Mirrored Then
                    For idx As Integer = 0 To bar.Part.Count - 1
                        'first part
                        If startIndex < 0 Then
                            startIndex = idx
                            isSteel = (bar.Part(idx).IsStainlessSteel)
                        ElseIf isSteel <> bar.Part(idx).IsStainlessSteel Then
                            endIndex = idx - 1

                            leftBar = New ShearReinforcement(bar, Viewport, startIndex, endIndex)
                            MyBase.Add(leftBar)
                            leftBar.Move(bar.OffsetX, bar.OffsetY)

                            isSteel = (bar.Part(idx).IsStainlessSteel)
                            startIndex = idx
                        End If
                    Next

                    'last part
                    endIndex = bar.Part.Count - 1
                    Dim rightBar As ShearReinforcement
                    rightBar = New ShearReinforcement(bar, Viewport, startIndex, endIndex)
                    MyBase.Add(rightBar)
                    rightBar.Move(bar.OffsetX, bar.OffsetY)
                    Reset()
                    height = Math.Max(height, MyBase.Bounds.Height)

                    ' The first two branches apply the same steps: move down by OffsetY, mirror
                    ' about (0, height), move down by height, then move by -(2·OffsetX + the
                    ' collection's current width) in X and by OffsetY - Diameter in Y. The first
                    ' branch covers names holding HP or SP outside variants B, E and F, and the
                    ' second covers the two listed names. All other bars are only mirrored and
                    ' moved down.
                    If Not (Variante.Equals("B") Or Variante.Equals("E") Or Variante.Equals("F")) AndAlso (bar.Name.Contains("HP") Or bar.Name.Contains("SP")) Then
                        Dim pointMirror As New vp_Point(0, height)
                        For i As Integer = count To Collection.Count - 1
                            Dim paste As vp_ViewBase = Collection(i)


                            paste.Move(0, -bar.OffsetY, 0)
                            paste.Mirror(pointMirror)
                            paste.Move(0, -height)
                            paste.Move(-2 * bar.OffsetX - MyBase.Bounds.Width, bar.OffsetY - bar.Diameter)
                        Next
                    ElseIf bar.Name.Equals("HIT-QS-12-HP-45-E") Or bar.Name.Equals("HIT-QS-12-SP-37.5-E") Then
                        Dim pointMirror As New vp_Point(0, height)
                        For i As Integer = count To Collection.Count - 1
                            Dim paste As vp_ViewBase = Collection(i)

                            paste.Move(0, -bar.OffsetY, 0)
                            paste.Mirror(pointMirror)
                            paste.Move(0, -height)
                            paste.Move(-2 * bar.OffsetX - MyBase.Bounds.Width, bar.OffsetY - bar.Diameter)
                        Next
                    Else
                        Dim pointMirror As New vp_Point(0, height)
                        For i As Integer = count To Collection.Count - 1
                            Dim paste As vp_ViewBase = Collection(i)

                            paste.Mirror(pointMirror)
                            paste.Move(0, -height)
                            ' The same joint width shift as above, here computed from each piece's
                            ' own width.
                            If JointWidth <> "" Then
                                Dim JointW As Integer = IIf(JointWidth.Equals("HP"), 80, 120)
                                Dim Right As Double = paste.Bounds.Width - (Math.Abs(bar.OffsetX) + JointW / 2)
                                Dim delta As Double = 155 - Right
                                paste.Move(delta, 0)
                            End If

                        Next
                    End If

                    bool = False
                    'only same azimuth
                    Exit For
                Else
                    If Not bool Then
                        Return
                    End If
                End If
            Next
        End If

    End Sub

End Class
