' Picks and builds the object that prints case-specific sections of a result, based on the current
' position's design code and geometry case. A shared constructor scans this assembly once for
' types implementing ISpecificPrinting that carry HitSpecificPrintingAttribute, and keeps them
' sorted by the attribute's Range. GetSpecificPrintingType walks that list and returns the first
' type whose two filter strings both accept the inputs. GetSpecificPrinting creates that type with
' the service provider and gives it the print options and position, or falls back to
' SpecificPrintingDefault when no type matches.
Imports System.Drawing
Imports HIT.Contract
Imports SellaVia.Common
Imports SellaVia.Measurement
Imports HIT.Contract.Sc
Imports HIT.Project
Imports FentaVan.Extensions
Public Class SpecificPrintingFactory
    Implements ISpecificPrintingFactory

    ''' <summary>
    ''' Registry of attributed printing types. Only the shared constructor fills it, and its order
    ''' sets priority because the lookup returns the first match.
    ''' </summary>
    Private Shared mAvailableCases As New List(Of Type)

    Shared Sub New()
        Dim types() As Type = GetType(SpecificPrintingFactory).Assembly.GetTypes

        For Each ttype As Type In types
            ' The interface is found by its name, so any type in this assembly that implements it
            ' and has the attribute gets registered.
            If Not ttype.GetInterface("ISpecificPrinting") Is Nothing Then
                Dim att() As Object = ttype.GetCustomAttributes(GetType(HitSpecificPrintingAttribute), False)
                If att.Length > 0 Then

                    Dim typeAttribute As HitSpecificPrintingAttribute = att(0)

                    ' Insertion sort: a type goes in before the first entry with a strictly larger
                    ' Range, or at the end. For example, with Ranges 1 and 3 present, a new 2
                    ' lands at index 1, and a new 3 is appended after the old 3. Equal Ranges
                    ' therefore keep the order GetTypes returned them in.
                    If mAvailableCases.Count = 0 Then
                        mAvailableCases.Add(ttype)
                    Else
                        For i As Integer = 0 To mAvailableCases.Count - 1
                            att = mAvailableCases.Item(i).GetCustomAttributes(GetType(HitSpecificPrintingAttribute), False)
                            Dim att1 As HitSpecificPrintingAttribute = att(0)
                            If typeAttribute.Range < att1.Range Then
                                mAvailableCases.Insert(i, ttype)
                                Exit For
                            End If
                        Next

                        ' Covers the case where no larger Range was found, so the loop inserted
                        ' nothing.
                        If mAvailableCases.Contains(ttype) = False Then
                            mAvailableCases.Add(ttype)
                        End If

                    End If

                End If
            End If
        Next


    End Sub

    Public Function GetSpecificPrinting(ByRef printOptions As ResultPrintOption, serviceContainer As IServiceProvider) As ISpecificPrinting Implements ISpecificPrintingFactory.GetSpecificPrinting
        ' The view controller's model must be a HitPosition, or the DirectCast throws.
        Dim pos As HitPosition = DirectCast(DirectCast(serviceContainer.GetService(Of IViewController), SellaVia.Common.IController).Model, HitPosition)
        Dim printingType As Type = GetSpecificPrintingType(pos.GeneralStatements.DesignCode, pos.Geometry.GeometryCase)
        Dim spcificPrinting As ISpecificPrinting = Nothing
        If printingType IsNot Nothing Then
            ' The chosen type needs a public constructor taking the service provider, as both
            ' classes below declare.
            spcificPrinting = Activator.CreateInstance(printingType, serviceContainer)
        End If
        If Not spcificPrinting Is Nothing Then
            If TypeOf spcificPrinting Is SpecificPrintingBase Then
                ' Only types derived from SpecificPrintingBase receive the options, but every
                ' created object gets the position.
                DirectCast(spcificPrinting, SpecificPrintingBase).Printingoptions = printOptions
            End If
            spcificPrinting.Position = pos
            Return spcificPrinting
        Else
            ' Used when either case string is empty or when no registered filter accepts the pair.
            Dim specDefault As New SpecificPrintingDefault(serviceContainer)
            specDefault.Printingoptions = printOptions
            specDefault.Position = pos
            Return specDefault
        End If


    End Function

    Public Shared Function GetSpecificPrintingType(designCode As String, geometryCase As String) As Type


        Dim sPrinting As Type = Nothing

        ' An empty geometry case or design code means no match, which sends the caller to the
        ' default printer.
        If geometryCase.Length = 0 Or designCode.Length = 0 Then Return Nothing

        For i As Integer = 0 To mAvailableCases.Count - 1

            Dim att() As Object = mAvailableCases(i).GetCustomAttributes(GetType(HitSpecificPrintingAttribute), False)
            Dim spa As HitSpecificPrintingAttribute = att(0)

            Dim foundGeometryCase As Boolean = False
            Dim foundDesignCode As Boolean = False

            ' A filter string works in one of three ways. Exactly "All" (after trimming) accepts
            ' anything. A string with neither "All" nor "\-" is a comma list of exact,
            ' case-sensitive entries. Anything else is an exclusion list.
            If spa.GeometryCases.Trim.Equals("All") Then
                foundGeometryCase = True
            ElseIf spa.GeometryCases.IndexOf("All") < 0 And spa.GeometryCases.IndexOf("\-") < 0 Then

                Dim temps() As String = spa.GeometryCases.Split(","c)
                For s As Integer = 0 To temps.GetUpperBound(0)
                    If geometryCase.Equals(temps(s).Trim) Then
                        foundGeometryCase = True
                        Exit For
                    End If
                Next
            Else '(A-D)(Z\-B,M)

                ' Exclusion mode starts by accepting and rejects on a hit. The string is split on
                ' "\-" (and on any literal "^"), each piece is trimmed and compared whole, without
                ' a comma split. Example: "All \- Case2" gives "All" and "Case2", so "Case2" is
                ' rejected and "Case1" is accepted.
                foundGeometryCase = True
                Dim temps() As String = spa.GeometryCases.Replace("\-", "^").Split("^"c)
                For s As Integer = 0 To temps.GetUpperBound(0)
                    If geometryCase.Equals(temps(s).Trim) Then
                        foundGeometryCase = False
                        Exit For
                    End If
                Next

            End If

            ' Design codes follow the same three modes as geometry cases.
            If spa.DesignCodes.Trim.Equals("All") Then
                foundDesignCode = True
            ElseIf spa.DesignCodes.IndexOf("All") < 0 And spa.DesignCodes.IndexOf("\-") < 0 Then

                Dim temps() As String = spa.DesignCodes.Split(","c)
                For s As Integer = 0 To temps.GetUpperBound(0)
                    If designCode.Equals(temps(s).Trim) Then
                        foundDesignCode = True
                        Exit For
                    End If
                Next
            Else

                foundDesignCode = True
                Dim temps() As String = spa.DesignCodes.Replace("\-", "^").Split("^"c)
                For s As Integer = 0 To temps.GetUpperBound(0)
                    If designCode.Equals(temps(s).Trim) Then
                        foundDesignCode = False
                        Exit For
                    End If
                Next

            End If

            ' Both filters must accept. Because the list is sorted, the lowest Range wins, and
            ' ties go to the earlier registered type.
            If foundGeometryCase And foundDesignCode Then
                sPrinting = mAvailableCases(i)
                Exit For
            End If

        Next

        Return sPrinting

    End Function

End Class

''' <summary>
''' Registered with Range 1. "Case1_3" is matched as one exact entry and "All" accepts every value.
''' </summary>
<HitSpecificPrinting(1, "Case1_3", "All")> _
Public Class SpecificPrinting_HIT_SC
    Inherits SpecificPrinting_HIT2_DIN1045_1

    Public Sub New(serviceContainer As System.IServiceProvider)
        MyBase.New(serviceContainer)
    End Sub
    ''' <summary>
    ''' The loads block prints only when the position's loads include a LoadsSc component. The ratio
    ''' output follows either way.
    ''' </summary>
    Protected Overrides Sub PrintLoadsHit2(g As System.Drawing.Graphics, Page As Integer)

        Dim loads As LoadsSc = Pos.Loads.GetComponent(Of LoadsSc)()
        If Not loads Is Nothing Then
            PrintLoadsHit2(g, Page, loads)
        End If

        PrintIsMedVedRatioSuccess(g, Page)
    End Sub

    ''' <summary>
    ''' Writes the underlined decisive-forces heading with max M, then min M and max V on later rows
    ''' aligned at _TabStop. Each value is converted into the application's moment or point-load
    ''' unit and followed by that unit's symbol.
    ''' </summary>
    Protected Overloads Sub PrintLoadsHit2(g As System.Drawing.Graphics, Page As Integer, loads As LoadsSc)
        With PageFrame

            Dim txt1 As String = String.Format("{0}</BOT/{1}/>", "min M", "Ed")
            Dim txt2 As String = String.Format("{0}</BOT/{1}/>", "max M", "Ed")
            Dim txt3 As String = String.Format("{0}</BOT/{1}/>", "max V", "Ed")

            .OutTextRow(False)
            .OutTextRowf(g, String.Format("</UNL/{0}/>:</tab[{1}]/>{2} = {3} {4}", _
                                         My.Resources.PagePrintingResultsRes.DecisiveForces, _TabStop, txt2, _
                                         loads.maxMed(locAppMeasureUnit.PointMomentUnit), _
                                         locAppMeasureUnit.PointMomentUnit.Symbol))
            .OutTextRowf(g, String.Format("</tab[{0}]/>{1} = {2} {3}", _TabStop, txt1, _
                                        loads.minMed(locAppMeasureUnit.PointMomentUnit), _
                                        locAppMeasureUnit.PointMomentUnit.Symbol))
            .OutTextRowf(g, String.Format("</tab[{0}]/>{1} = {2} {3}", _TabStop, txt3, _
                                        loads.maxVed(locAppMeasureUnit.PointloadUnit), _
                                        locAppMeasureUnit.PointloadUnit.Symbol))
        End With
    End Sub

    ''' <summary>
    ''' Prints an underlined heading, then the site-reinforcement text from resources through the
    ''' "{0}" format.
    ''' </summary>
    Public Overrides Sub PrintBuildingSiteReinforcement(g As System.Drawing.Graphics, Page As Integer)
        Dim print_string As String
        With _PageFrame
            .OutTextRow(False)
            .OutTextRowf(g, String.Format("</UNL/{0}/>", My.Resources.SpecificPrintingRes.RequiredSupplementaryReinforcement))
            print_string = "{0}"
            Dim strSC As String = My.Resources.SpecificPrintingRes.LayingNecessarySiteReinforcementSC
            printString(g, print_string, strSC)
        End With
    End Sub

    ''' <summary>
    ''' Writes the approval sentence and then the approval image at the left client edge.
    ''' </summary>
    Protected Overrides Sub PrintQualityMarks(g As System.Drawing.Graphics, Page As Integer)

        With _PageFrame

            Dim p As Point = New Point(CInt(.Current.X), CInt(.Current.Y))
            ' If there is too little room, a new page may start before the block, so the text and
            ' image stay together.
            If NewPageIfAvailableSpaceIsTooSmall(5, 1) Then
                p.Y = CInt(.Current.Y - .HeightRow)
            End If

            Dim uses As String = String.Format(My.Resources.PagePrintingResultsRes.ApprovalEndSentenceSC)
            .OutTextMultiRowf(g, uses)
            p.X = CInt(.ClientBound.X)
            p.Y = CInt(.Current.Y)

            ' The image is 10 units wide, and its height keeps the bitmap's aspect ratio. A
            ' 200×100 bitmap gives 10 × 100 / 200 = 5.
            .DrawImage(g, My.Resources.SpecificPrintingRes.Ü_MPA_NRW_HIT_SDV_SMV_SZV, New RectangleF(p.X, p.Y, 10, 10 * My.Resources.SpecificPrintingRes.Ü_MPA_NRW_HIT_SDV_SMV_SZV.Height / My.Resources.SpecificPrintingRes.Ü_MPA_NRW_HIT_SDV_SMV_SZV.Width), True)
            .OutTextRow(2)
        End With
    End Sub
    ''' <summary>
    ''' The empty override means no fire-protection section is written for this type.
    ''' </summary>
    Public Overrides Sub PrintFireProtection(g As System.Drawing.Graphics, Page As Integer)
    End Sub


    Public Overrides Sub PrintBuildingPhysics(g As System.Drawing.Graphics, Page As Integer)

        ' The section appears only when the BuildingPhysics print option is set.
        If Printingoptions.BuildingPhysics Then
            With _PageFrame
                .OutTextRow(False)
                .OutTextRowf(g, String.Format("</UNL/{0}/>", My.Resources.SpecificPrintingRes.BuildingPhysics))
                .OutTextRow(g, My.Resources.SpecificPrintingRes.CharacteristicValuesSC, False)
                .OutTextRow(False)
            End With
        End If
    End Sub
End Class

''' <summary>
''' Adds no behaviour of its own. Its Range 1 attribute with "All" and the single exact entry "A
''' HIT2" lets the factory pick the inherited HIT2 printing for that case.
''' </summary>
<HitSpecificPrinting(1, "All", "A HIT2")> _
Public Class SpecificPrinting_HIT2_A
    Inherits SpecificPrinting_HIT2_DIN1045_1

    Public Sub New(serviceContainer As IServiceProvider)
        MyBase.New(serviceContainer)
    End Sub

End Class
