' Produces graphic items holding DSLs for HIT elements, with positions taken either from a lookup
' table built in memory or from plan tables read over an OleDb connection. The constructor stores
' the connection and service provider and fills that table at once, and createDSLs reads it with
' counts scaled by 1000 / length. The ZD, MD, MVX, ZVX and ZDX methods all go through
' getCsbPlanPositions. It finds a plan key by main type, insulating width, bar count,
' CompoundShearBrackets count, diameter and length, and falls back to the insulating width "ALL".
' For lengths under 1000 it retries with scaled counts and keeps a matching share of the
' positions. Two obsolete helpers place fixed X values over rows the caller supplies, and Dispose
' only drops the in-memory table, leaving the connection to the caller.
Imports JetOleDb
Imports HIT.Contract
Imports HIT.Data.Graphic.Contracts
Imports FentaVan.Extensions
Imports HIT.Contract.Sc
Imports HIT.Project

Public Class HIT2DSLFactory
    Implements IDisposable


#Region "Private fields"
    ''' <summary>
    ''' Keyed by diameter, bar count and DSL count. Each list holds as many values as its key's
    ''' DSLCount, which lets createDSLs index up to compoundDSL - 1 without running past the end.
    ''' Rebuilt by FillMeasurements and set to Nothing by Dispose, after which createDSLs fails on
    ''' it.
    ''' </summary>
    Private _MeasuresDSL As Dictionary(Of BarDSLDiameterCountKey, List(Of Double))
    ''' <summary>
    ''' Shared by both queries of getCsbPlanPositions. This class never opens, closes or disposes
    ''' it; execute leaves the open state to the data adapter.
    ''' </summary>
    Private ReadOnly _connection As OleDbConnection = Nothing
    ''' <summary>
    ''' Resolves IHitDataBase, whose DataElementFactory turns an element's Type into the
    ''' IHit2DataElement that the create methods read.
    ''' </summary>
    Private ReadOnly m_serviceProvider As IServiceProvider
#End Region

    ''' <summary>
    ''' Both arguments are checked before anything else and the lookup table is filled last, so a
    ''' constructed instance is ready for createDSLs at once. The connection reference is only read,
    ''' so ByRef leaves the caller's variable unchanged.
    ''' </summary>
    Public Sub New(ByRef connection As OleDbConnection, serviceProvider As IServiceProvider)
        _connection = connection.ThrowIfNull("connection")
        m_serviceProvider = serviceProvider.ThrowIfNull("serviceProvider")

        FillMeasurements()
    End Sub

#Region "IDisposable Support"
    Private disposedValue As Boolean

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not disposedValue Then
            _MeasuresDSL = Nothing
        End If
        disposedValue = True
    End Sub

    ''' <summary>
    ''' Dispose object
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        ' No finalizer is declared in this class; the call still keeps one added in a derived
        ' class from running after an explicit Dispose.
        GC.SuppressFinalize(Me)
    End Sub
#End Region

    ''' <summary>
    ''' Builds the fixed table behind createDSLs: 80 entries for diameters 6, 8, 10 and 12. DSL
    ''' counts 2 and 3 cover bar counts 2 to 8, while DSL counts 4 and 6 cover only bar counts 4, 6
    ''' and 8. Dictionary.Add throws on a key that is already present, so a new row must use a
    ''' combination not yet listed or the constructor fails.
    ''' </summary>
    Private Sub FillMeasurements()

        ' A fresh dictionary each call, so calling this again replaces the table instead of adding
        ' to it.
        _MeasuresDSL = New Dictionary(Of BarDSLDiameterCountKey, List(Of Double))

        Dim key As New BarDSLDiameterCountKey

        ' For DSLCount 2, every bar count and diameter maps to the same two values, 248.5 then
        ' 500.
        key.Diameter = 6
        key.BarCount = 2
        key.DSLCount = 2
        _MeasuresDSL.Add(key, New List(Of Double) From {
                         248.5, 500})
        key.Diameter = 6
        key.BarCount = 3
        key.DSLCount = 2
        _MeasuresDSL.Add(key, New List(Of Double) From {
                         248.5, 500})
        key.Diameter = 6
        key.BarCount = 4
        key.DSLCount = 2
        _MeasuresDSL.Add(key, New List(Of Double) From {
                         248.5, 500})
        key.Diameter = 6
        key.BarCount = 5
        key.DSLCount = 2
        _MeasuresDSL.Add(key, New List(Of Double) From {
                         248.5, 500})
        key.Diameter = 6
        key.BarCount = 6
        key.DSLCount = 2
        _MeasuresDSL.Add(key, New List(Of Double) From {
                         248.5, 500})
        key.Diameter = 6
        key.BarCount = 7
        key.DSLCount = 2
        _MeasuresDSL.Add(key, New List(Of Double) From {
                         248.5, 500})
        key.Diameter = 6
        key.BarCount = 8
        key.DSLCount = 2
        _MeasuresDSL.Add(key, New List(Of Double) From {
                         248.5, 500})
        ' With DSLCount 3 the list grows to three values, 248.5 followed by 250 twice; list length
        ' tracks DSLCount throughout the table.
        key.Diameter = 6
        key.BarCount = 2
        key.DSLCount = 3
        _MeasuresDSL.Add(key, New List(Of Double) From {
                         248.5, 250, 250})
        key.Diameter = 6
        key.BarCount = 3
        key.DSLCount = 3
        _MeasuresDSL.Add(key, New List(Of Double) From {
                         248.5, 250, 250})
        key.Diameter = 6
        key.BarCount = 4
        key.DSLCount = 3
        _MeasuresDSL.Add(key, New List(Of Double) From {
                         248.5, 250, 250})
        key.Diameter = 6
        key.BarCount = 5
        key.DSLCount = 3
        _MeasuresDSL.Add(key, New List(Of Double) From {
                         248.5, 250, 250})
        key.Diameter = 6
        key.BarCount = 6
        key.DSLCount = 3
        _MeasuresDSL.Add(key, New List(Of Double) From {
                         248.5, 250, 250})
        key.Diameter = 6
        key.BarCount = 7
        key.DSLCount = 3
        _MeasuresDSL.Add(key, New List(Of Double) From {
                         248.5, 250, 250})
        key.Diameter = 6
        key.BarCount = 8
        key.DSLCount = 3
        _MeasuresDSL.Add(key, New List(Of Double) From {
                         248.5, 250, 250})
        ' Diameters 8, 10 and 12 below repeat the diameter 6 pattern for DSL counts 2 and 3 with
        ' identical values.
        key.Diameter = 8
        key.BarCount = 2
        key.DSLCount = 2
        _MeasuresDSL.Add(key, New List(Of Double) From {
                         248.5, 500})
        key.Diameter = 8
        key.BarCount = 3
        key.DSLCount = 2
        _MeasuresDSL.Add(key, New List(Of Double) From {
                         248.5, 500})
        key.Diameter = 8
        key.BarCount = 4
        key.DSLCount = 2
        _MeasuresDSL.Add(key, New List(Of Double) From {
                         248.5, 500})
        key.Diameter = 8
        key.BarCount = 5
        key.DSLCount = 2
        _MeasuresDSL.Add(key, New List(Of Double) From {
                         248.5, 500})
        key.Diameter = 8
        key.BarCount = 6
        key.DSLCount = 2
        _MeasuresDSL.Add(key, New List(Of Double) From {
                         248.5, 500})
        key.Diameter = 8
        key.BarCount = 7
        key.DSLCount = 2
        _MeasuresDSL.Add(key, New List(Of Double) From {
                         248.5, 500})
        key.Diameter = 8
        key.BarCount = 8
        key.DSLCount = 2
        _MeasuresDSL.Add(key, New List(Of Double) From {
                         248.5, 500})
        key.Diameter = 8
        key.BarCount = 2
        key.DSLCount = 3
        _MeasuresDSL.Add(key, New List(Of Double) From {
                         248.5, 250, 250})
        key.Diameter = 8
        key.BarCount = 3
        key.DSLCount = 3
        _MeasuresDSL.Add(key, New List(Of Double) From {
                         248.5, 250, 250})
        key.Diameter = 8
        key.BarCount = 4
        key.DSLCount = 3
        _MeasuresDSL.Add(key, New List(Of Double) From {
                         248.5, 250, 250})
        key.Diameter = 8
        key.BarCount = 5
        key.DSLCount = 3
        _MeasuresDSL.Add(key, New List(Of Double) From {
                         248.5, 250, 250})
        key.Diameter = 8
        key.BarCount = 6
        key.DSLCount = 3
        _MeasuresDSL.Add(key, New List(Of Double) From {
                         248.5, 250, 250})
        key.Diameter = 8
        key.BarCount = 7
        key.DSLCount = 3
        _MeasuresDSL.Add(key, New List(Of Double) From {
                         248.5, 250, 250})
        key.Diameter = 8
        key.BarCount = 8
        key.DSLCount = 3
        _MeasuresDSL.Add(key, New List(Of Double) From {
                         248.5, 250, 250})
        key.Diameter = 10
        key.BarCount = 2
        key.DSLCount = 2
        _MeasuresDSL.Add(key, New List(Of Double) From {
                         248.5, 500})
        key.Diameter = 10
        key.BarCount = 3
        key.DSLCount = 2
        _MeasuresDSL.Add(key, New List(Of Double) From {
                         248.5, 500})
        key.Diameter = 10
        key.BarCount = 4
        key.DSLCount = 2
        _MeasuresDSL.Add(key, New List(Of Double) From {
                         248.5, 500})
        key.Diameter = 10
        key.BarCount = 5
        key.DSLCount = 2
        _MeasuresDSL.Add(key, New List(Of Double) From {
                         248.5, 500})
        key.Diameter = 10
        key.BarCount = 6
        key.DSLCount = 2
        _MeasuresDSL.Add(key, New List(Of Double) From {
                         248.5, 500})
        key.Diameter = 10
        key.BarCount = 7
        key.DSLCount = 2
        _MeasuresDSL.Add(key, New List(Of Double) From {
                         248.5, 500})
        key.Diameter = 10
        key.BarCount = 8
        key.DSLCount = 2
        _MeasuresDSL.Add(key, New List(Of Double) From {
                         248.5, 500})
        key.Diameter = 10
        key.BarCount = 2
        key.DSLCount = 3
        _MeasuresDSL.Add(key, New List(Of Double) From {
                         248.5, 250, 250})
        key.Diameter = 10
        key.BarCount = 3
        key.DSLCount = 3
        _MeasuresDSL.Add(key, New List(Of Double) From {
                         248.5, 250, 250})
        key.Diameter = 10
        key.BarCount = 4
        key.DSLCount = 3
        _MeasuresDSL.Add(key, New List(Of Double) From {
                         248.5, 250, 250})
        key.Diameter = 10
        key.BarCount = 5
        key.DSLCount = 3
        _MeasuresDSL.Add(key, New List(Of Double) From {
                         248.5, 250, 250})
        key.Diameter = 10
        key.BarCount = 6
        key.DSLCount = 3
        _MeasuresDSL.Add(key, New List(Of Double) From {
                         248.5, 250, 250})
        key.Diameter = 10
        key.BarCount = 7
        key.DSLCount = 3
        _MeasuresDSL.Add(key, New List(Of Double) From {
                         248.5, 250, 250})
        key.Diameter = 10
        key.BarCount = 8
        key.DSLCount = 3
        _MeasuresDSL.Add(key, New List(Of Double) From {
                         248.5, 250, 250})
        key.Diameter = 12
        key.BarCount = 2
        key.DSLCount = 2
        _MeasuresDSL.Add(key, New List(Of Double) From {
                         248.5, 500})
        key.Diameter = 12
        key.BarCount = 3
        key.DSLCount = 2
        _MeasuresDSL.Add(key, New List(Of Double) From {
                         248.5, 500})
        key.Diameter = 12
        key.BarCount = 4
        key.DSLCount = 2
        _MeasuresDSL.Add(key, New List(Of Double) From {
                         248.5, 500})
        key.Diameter = 12
        key.BarCount = 5
        key.DSLCount = 2
        _MeasuresDSL.Add(key, New List(Of Double) From {
                         248.5, 500})
        key.Diameter = 12
        key.BarCount = 6
        key.DSLCount = 2
        _MeasuresDSL.Add(key, New List(Of Double) From {
                         248.5, 500})
        key.Diameter = 12
        key.BarCount = 7
        key.DSLCount = 2
        _MeasuresDSL.Add(key, New List(Of Double) From {
                         248.5, 500})
        key.Diameter = 12
        key.BarCount = 8
        key.DSLCount = 2
        _MeasuresDSL.Add(key, New List(Of Double) From {
                         248.5, 500})
        key.Diameter = 12
        key.BarCount = 2
        key.DSLCount = 3
        _MeasuresDSL.Add(key, New List(Of Double) From {
                         248.5, 250, 250})
        key.Diameter = 12
        key.BarCount = 3
        key.DSLCount = 3
        _MeasuresDSL.Add(key, New List(Of Double) From {
                         248.5, 250, 250})
        key.Diameter = 12
        key.BarCount = 4
        key.DSLCount = 3
        _MeasuresDSL.Add(key, New List(Of Double) From {
                         248.5, 250, 250})
        key.Diameter = 12
        key.BarCount = 5
        key.DSLCount = 3
        _MeasuresDSL.Add(key, New List(Of Double) From {
                         248.5, 250, 250})
        key.Diameter = 12
        key.BarCount = 6
        key.DSLCount = 3
        _MeasuresDSL.Add(key, New List(Of Double) From {
                         248.5, 250, 250})
        key.Diameter = 12
        key.BarCount = 7
        key.DSLCount = 3
        _MeasuresDSL.Add(key, New List(Of Double) From {
                         248.5, 250, 250})
        key.Diameter = 12
        key.BarCount = 8
        key.DSLCount = 3
        _MeasuresDSL.Add(key, New List(Of Double) From {
                         248.5, 250, 250})

        '4-fach Bügel

        key.Diameter = 6
        ' The DSLCount 4 rows start here, with Diameter 6 set just above. Their lists carry four
        ' values, and only bar counts 4, 6 and 8 are listed, so a lookup with 2, 3, 5 or 7 bars
        ' and four DSLs finds nothing.
        key.BarCount = 4
        key.DSLCount = 4
        _MeasuresDSL.Add(key, New List(Of Double) From {
                         123.5, 250, 250, 250
                         })
        ' Only BarCount is reassigned; Diameter and DSLCount keep the values set above, so this
        ' row is diameter 6, six bars, four DSLs.
        key.BarCount = 6
        _MeasuresDSL.Add(key, New List(Of Double) From {
                         123.5, 250, 250, 250
                         })
        key.BarCount = 8
        _MeasuresDSL.Add(key, New List(Of Double) From {
                         123.5, 250, 250, 250
                         })
        key.Diameter = 8
        key.BarCount = 4
        key.DSLCount = 4
        _MeasuresDSL.Add(key, New List(Of Double) From {
                         123.5, 250, 250, 250
                         })
        key.BarCount = 6
        _MeasuresDSL.Add(key, New List(Of Double) From {
                         123.5, 250, 250, 250
                         })
        key.BarCount = 8
        _MeasuresDSL.Add(key, New List(Of Double) From {
                         123.5, 250, 250, 250
                         })
        key.Diameter = 10
        key.BarCount = 4
        key.DSLCount = 4
        _MeasuresDSL.Add(key, New List(Of Double) From {
                         123.5, 250, 250, 250
                         })
        key.BarCount = 6
        _MeasuresDSL.Add(key, New List(Of Double) From {
                         123.5, 250, 250, 250
                         })
        key.BarCount = 8
        _MeasuresDSL.Add(key, New List(Of Double) From {
                         123.5, 250, 250, 250
                         })
        ' Diameter 12 is the one diameter whose four-DSL values differ from the others: 148.5
        ' first for four bars, and a different list for six and eight bars below.
        key.Diameter = 12
        key.BarCount = 4
        key.DSLCount = 4
        _MeasuresDSL.Add(key, New List(Of Double) From {
                         148.5, 250, 250, 250
                         })
        ' For six and eight bars at diameter 12, the values after 140.5 are 216, 284, 216 rather
        ' than 250 three times.
        key.BarCount = 6
        _MeasuresDSL.Add(key, New List(Of Double) From {
                         140.5, 216, 284, 216
                         })
        key.BarCount = 8
        _MeasuresDSL.Add(key, New List(Of Double) From {
                         140.5, 216, 284, 216
                         })

        '6-fach Bügel
        key.Diameter = 6
        ' DSLCount 6 rows: every diameter with bar counts 4, 6 and 8 gets the same six values,
        ' with 264 in fourth place between pairs of 116.
        key.DSLCount = 6
        key.BarCount = 4
        _MeasuresDSL.Add(key, New List(Of Double) From {
                         134.5, 116, 116, 264, 116, 116
                         })
        key.Diameter = 6
        key.DSLCount = 6
        key.BarCount = 6
        _MeasuresDSL.Add(key, New List(Of Double) From {
                         134.5, 116, 116, 264, 116, 116
                         })
        key.Diameter = 6
        key.DSLCount = 6
        key.BarCount = 8
        _MeasuresDSL.Add(key, New List(Of Double) From {
                         134.5, 116, 116, 264, 116, 116
                         })
        key.Diameter = 8
        key.DSLCount = 6
        key.BarCount = 4
        _MeasuresDSL.Add(key, New List(Of Double) From {
                         134.5, 116, 116, 264, 116, 116
                         })
        key.Diameter = 8
        key.DSLCount = 6
        key.BarCount = 6
        _MeasuresDSL.Add(key, New List(Of Double) From {
                         134.5, 116, 116, 264, 116, 116
                         })
        key.Diameter = 8
        key.DSLCount = 6
        key.BarCount = 8
        _MeasuresDSL.Add(key, New List(Of Double) From {
                         134.5, 116, 116, 264, 116, 116
                         })
        key.Diameter = 10
        key.DSLCount = 6
        key.BarCount = 4
        _MeasuresDSL.Add(key, New List(Of Double) From {
                         134.5, 116, 116, 264, 116, 116
                         })
        key.Diameter = 10
        key.DSLCount = 6
        key.BarCount = 6
        _MeasuresDSL.Add(key, New List(Of Double) From {
                         134.5, 116, 116, 264, 116, 116
                         })
        key.Diameter = 10
        key.DSLCount = 6
        key.BarCount = 8
        _MeasuresDSL.Add(key, New List(Of Double) From {
                         134.5, 116, 116, 264, 116, 116
                         })
        key.Diameter = 12
        key.DSLCount = 6
        key.BarCount = 4
        _MeasuresDSL.Add(key, New List(Of Double) From {
                         134.5, 116, 116, 264, 116, 116
                         })
        key.Diameter = 12
        key.DSLCount = 6
        key.BarCount = 6
        _MeasuresDSL.Add(key, New List(Of Double) From {
                         134.5, 116, 116, 264, 116, 116
                         })
        key.Diameter = 12
        key.DSLCount = 6
        key.BarCount = 8
        _MeasuresDSL.Add(key, New List(Of Double) From {
                         134.5, 116, 116, 264, 116, 116
                         })

    End Sub

#Region "Methods for DSLs"
    ''' <summary>
    ''' Reads the DSL values for an element from the in-memory table. Counts are scaled by 1000 /
    ''' length so that a shorter element looks up the row of the scaled size, and then only the
    ''' first compoundDSL values are used. Returns Nothing when no row matches the scaled key.
    ''' </summary>
    Friend Function createDSLs(position As HitPosition, element As IHit2Element) As IGraphicItem
        ' CType throws InvalidCastException if the element returned for element.Type does not
        ' implement IHit2DataElement.
        Dim dataElement = CType(m_serviceProvider.GetService(Of IHitDataBase).DataElementFactory.GetElement(element.Type), IHit2DataElement)

        Dim compoundDSL = dataElement.CompoundShearBrackets
        ' Shear bars win when their count is above zero; otherwise tension bars are used. The
        ' diameter below follows the same rule but is checked independently, so zero shear bars
        ' with a nonzero shear bar diameter still uses that diameter. IIf evaluates both
        ' properties and returns Object, converted to Integer on assignment.
        Dim totalBars As Integer = IIf(dataElement.Shearbars > 0, dataElement.Shearbars, dataElement.Tensionbars)
        Dim diameter As Integer = IIf(dataElement.ShearbarDiameter > 0, dataElement.ShearbarDiameter, dataElement.TensionbarDiameter)
        Dim length = dataElement.Length

        ' CInt rounds half to even: length 500 gives 2, 250 gives 4, 400 gives 2.5 rounded to 2,
        ' 1000 gives 1, and 2000 gives 0.5 rounded to 0. A result of 0 scales both counts to 0, so
        ' no key matches. A zero length makes this line throw.
        Dim multiplicator = CInt(1000 / length)

        ' Example: length 500, two shear bars, one compound DSL and diameter 8 give the key
        ' diameter 8, four bars, two DSLs, whose list is 248.5, 500.
        Dim dbKey As New BarDSLDiameterCountKey With {
            .BarCount = totalBars * multiplicator,
            .Diameter = diameter,
            .DSLCount = compoundDSL * multiplicator
        }

        ' A missing combination is not an error here; the caller receives Nothing.
        If Not _MeasuresDSL.ContainsKey(dbKey) Then
            Return Nothing
        End If

        Dim yPositions = _MeasuresDSL.Item(dbKey)

        Dim dsLs As New DSLs()

        ' The stored list has compoundDSL * multiplicator values, so this loop reads only the
        ' first share. For the example above, it adds one DSL with 248.5.
        For i = 0 To compoundDSL - 1
            ' Each table value goes into the first argument of Add, the slot that takes XPosition
            ' in the plan-based methods. The second argument is always HIT2GraphicElement.DSLY and
            ' the last is always False.
            dsLs.Add(yPositions.Item(i), HIT2GraphicElement.DSLY, HIT2GraphicElement.DSLLENGTH, False)
        Next i


        Return dsLs

    End Function

    ''' <summary>
    ''' Builds DSLs from the database plan for the element's type. Each plan position is passed on
    ''' as X, Y and its mirrored flag, with the length HIT2GraphicElement.DSLLENGTH.
    ''' </summary>
    Friend Function createDSLsZD(position As HitPosition, element As IHit2Element) As IGraphicItem
        Dim dsls As DSLs = Nothing
        Dim dataElement = CType(m_serviceProvider.GetService(Of IHitDataBase).DataElementFactory.GetElement(element.Type), IHit2DataElement)
        Dim planPositions = getCsbPlanPositions(dataElement)

        ' Nothing means no plan key matched even after the fallbacks in getCsbPlanPositions; a
        ' matched key with no arrangement rows yields an empty DSLs instead.
        If planPositions IsNot Nothing Then
            dsls = New DSLs()
            For Each planPosition In planPositions
                dsls.Add(planPosition.XPosition, planPosition.YPosition, HIT2GraphicElement.DSLLENGTH, planPosition.Mirrored)
            Next
        End If

        Return dsls
    End Function

    ''' <summary>
    ''' Diese Methode erstellt MDs.
    ''' </summary>
    Friend Function createDSLsMD(position As HitPosition, element As IHit2Element) As IGraphicItem
        ' Same steps as createDSLsZD: resolve the data element, read its plan positions, and copy
        ' them into a new DSLs in plan order.
        Dim dsls As DSLs = Nothing
        Dim dataElement = CType(m_serviceProvider.GetService(Of IHitDataBase).DataElementFactory.GetElement(element.Type), IHit2DataElement)
        Dim planPositions = getCsbPlanPositions(dataElement)

        If planPositions IsNot Nothing Then
            dsls = New DSLs()
            For Each planPosition In planPositions
                dsls.Add(planPosition.XPosition, planPosition.YPosition, HIT2GraphicElement.DSLLENGTH, planPosition.Mirrored)
            Next
        End If

        Return dsls
    End Function

    ''' <summary>
    ''' Unlike the other plan-based methods, the caller passes the data element itself, so no lookup
    ''' through the service provider happens.
    ''' </summary>
    Friend Function createDSLsMVX(position As HitPosition, dataElement As IHit2DataElement) As IGraphicItem
        Dim dsls As DSLs = Nothing
        Dim planPositions = getCsbPlanPositions(dataElement)

        If planPositions IsNot Nothing Then
            dsls = New DSLs()
            For Each planPosition In planPositions
                dsls.Add(planPosition.XPosition, planPosition.YPosition, HIT2GraphicElement.DSLLENGTH, planPosition.Mirrored)
            Next
        End If

        Return dsls
    End Function

    ''' <summary>
    ''' Same path as createDSLsZD, returning Nothing when no plan matches and an empty DSLs when the
    ''' plan has no positions.
    ''' </summary>
    Friend Function createDSLsZVX(position As HitPosition, element As IHit2Element) As IGraphicItem
        Dim dsls As DSLs = Nothing
        Dim dataElement = CType(m_serviceProvider.GetService(Of IHitDataBase).DataElementFactory.GetElement(element.Type), IHit2DataElement)
        Dim planPositions = getCsbPlanPositions(dataElement)

        If planPositions IsNot Nothing Then
            dsls = New DSLs()
            For Each planPosition In planPositions
                dsls.Add(planPosition.XPosition, planPosition.YPosition, HIT2GraphicElement.DSLLENGTH, planPosition.Mirrored)
            Next
        End If

        Return dsls
    End Function

    ''' <summary>
    ''' Diese Methode erstellt DOPPELDSLs
    ''' </summary>
    Friend Function createDSLsZDX(position As HitPosition, element As IHit2Element) As IGraphicItem
        ' Same path as createDSLsZD; the positions come from the plan tables, not from the
        ' in-memory table used by createDSLs.
        Dim dsls As DSLs = Nothing
        Dim dataElement = CType(m_serviceProvider.GetService(Of IHitDataBase).DataElementFactory.GetElement(element.Type), IHit2DataElement)
        Dim planPositions = getCsbPlanPositions(dataElement)

        If planPositions IsNot Nothing Then
            dsls = New DSLs()
            For Each planPosition In planPositions
                dsls.Add(planPosition.XPosition, planPosition.YPosition, HIT2GraphicElement.DSLLENGTH, planPosition.Mirrored)
            Next
        End If

        Return dsls
    End Function
#End Region

    ''' <summary>
    ''' Runs a command through an OleDbDataAdapter and returns the result as the table named tblDSL.
    ''' Fill opens the connection if it is closed and closes it again afterwards, and leaves an
    ''' already open connection open.
    ''' </summary>
    Private Function execute(ByRef command As OleDbCommand) As DataTable
        Dim da = New OleDbDataAdapter(command)
        Dim ds = New DataSet()
        da.Fill(ds, "tblDSL")

        Return ds.Tables("tblDSL")
    End Function

    ''' <summary>
    ''' Reparaturfunktion/Workaround für MD-Elementen bei 250er mm Länge, bis das Datenbankdesign angepasst ist.
    ''' </summary>
    ''' <param name="dataElement">Ausgangselement</param>
    <Obsolete("Reparaturfunktion/Workaround für MD-Elementen bei 250er mm Länge, bis das Datenbankdesign angepasst ist.")>
    Public Function getDslsFor250erMDs(ByVal dataElement As IHit2DataElement, ByVal rows As DataRowCollection) As DSLs
        ' The DSLs is created up front and replaced by Nothing for unsupported counts. X values
        ' are fixed per CompoundShearBrackets count, while Y and the mirrored flag come from the
        ' caller's rows in order.
        Dim dsls As New DSLs

        ' Fewer rows than compound DSLs returns Nothing before any row is indexed; surplus rows
        ' are ignored.
        If rows.Count < dataElement.CompoundShearBrackets Then
            Return Nothing
        End If

        ' Only counts 1 and 2 are handled. A count of 0 passes the row check and ends in Case Else
        ' with Nothing.
        Select Case dataElement.CompoundShearBrackets
            Case 1
                dsls.Add(125, CDbl(rows(0)("YPosition")), HIT2GraphicElement.DSLLENGTH, CBool(rows(0)("mirrored")))
            Case 2
                ' Example: two rows give DSLs at X 82.5 and 85, with Y and mirrored taken from
                ' rows 0 and 1.
                dsls.Add(82.5, CDbl(rows(0)("YPosition")), HIT2GraphicElement.DSLLENGTH, CBool(rows(0)("mirrored")))
                dsls.Add(85, CDbl(rows(1)("YPosition")), HIT2GraphicElement.DSLLENGTH, CBool(rows(1)("mirrored")))
            Case Else
                dsls = Nothing
        End Select

        Return dsls
    End Function

    ''' <summary>
    ''' Reparaturfunktion/Workaround für MD-Elementen bei 500er mm Länge, bis das Datenbankdesign angepasst ist.
    ''' </summary>
    ''' <param name="dataElement">Ausgangselement</param>
    <Obsolete("Reparaturfunktion/Workaround für MD-Elementen bei 500er mm Länge, bis das Datenbankdesign angepasst ist.")>
    Public Function getDslsFor500erMDs(ByVal dataElement As IHit2DataElement, rows As DataRowCollection) As DSLs
        ' Same contract as getDslsFor250erMDs, but counts 2 to 5 are handled, each with its own
        ' fixed X values; 1 and anything above 5 give Nothing.
        Dim dsls As New DSLs

        If rows.Count < dataElement.CompoundShearBrackets Then
            Return Nothing
        End If

        Select Case dataElement.CompoundShearBrackets
            Case 2
                dsls.Add(125, CDbl(rows(0)("YPosition")), HIT2GraphicElement.DSLLENGTH, CBool(rows(0)("mirrored")))
                dsls.Add(250, CDbl(rows(1)("YPosition")), HIT2GraphicElement.DSLLENGTH, CBool(rows(1)("mirrored")))
            Case 3
                dsls.Add(125, CDbl(rows(0)("YPosition")), HIT2GraphicElement.DSLLENGTH, CBool(rows(0)("mirrored")))
                dsls.Add(125, CDbl(rows(1)("YPosition")), HIT2GraphicElement.DSLLENGTH, CBool(rows(1)("mirrored")))
                dsls.Add(125, CDbl(rows(2)("YPosition")), HIT2GraphicElement.DSLLENGTH, CBool(rows(2)("mirrored")))
            ' Four DSLs all sit at X 100; five use 100 for the first and 75 for the remaining
            ' four.
            Case 4
                dsls.Add(100, CDbl(rows(0)("YPosition")), HIT2GraphicElement.DSLLENGTH, CBool(rows(0)("mirrored")))
                dsls.Add(100, CDbl(rows(1)("YPosition")), HIT2GraphicElement.DSLLENGTH, CBool(rows(1)("mirrored")))
                dsls.Add(100, CDbl(rows(2)("YPosition")), HIT2GraphicElement.DSLLENGTH, CBool(rows(2)("mirrored")))
                dsls.Add(100, CDbl(rows(3)("YPosition")), HIT2GraphicElement.DSLLENGTH, CBool(rows(3)("mirrored")))
            Case 5
                dsls.Add(100, CDbl(rows(0)("YPosition")), HIT2GraphicElement.DSLLENGTH, CBool(rows(0)("mirrored")))
                dsls.Add(75, CDbl(rows(1)("YPosition")), HIT2GraphicElement.DSLLENGTH, CBool(rows(1)("mirrored")))
                dsls.Add(75, CDbl(rows(2)("YPosition")), HIT2GraphicElement.DSLLENGTH, CBool(rows(2)("mirrored")))
                dsls.Add(75, CDbl(rows(3)("YPosition")), HIT2GraphicElement.DSLLENGTH, CBool(rows(3)("mirrored")))
                dsls.Add(75, CDbl(rows(4)("YPosition")), HIT2GraphicElement.DSLLENGTH, CBool(rows(4)("mirrored")))
            Case Else
                dsls = Nothing
        End Select

        Return dsls
    End Function

    ''' <summary>
    ''' Gathers the lookup values from the data element and queries the plan, retrying at a scaled
    ''' length when an element shorter than 1000 has no plan of its own.
    ''' </summary>
    Private Function getCsbPlanPositions(ByVal dataElement As IHit2DataElement) As List(Of PlanPosition)
        dataElement.ThrowIfNull("dataElement")

        Dim mainType = dataElement.MainType
        Dim insulatingWidthName = dataElement.InsulatingWidth.ToString
        ' Unlike createDSLs, the bar count here is the sum of shear and tension bars, not one or
        ' the other.
        Dim barCount = dataElement.Shearbars + dataElement.Tensionbars
        Dim csbCount = dataElement.CompoundShearBrackets
        Dim barDiameter = dataElement.ShearbarDiameter
        Dim length = dataElement.Length

        ' The diameter switches to the tension bar diameter only when there are no shear bars. So
        ' it is decided by the bar count, not by the diameter being zero as in createDSLs.
        If dataElement.Shearbars = 0 Then
            barDiameter = dataElement.TensionbarDiameter
        End If

        Dim res = getCsbPlanPositions(mainType, insulatingWidthName, barCount, csbCount, barDiameter, length)

        ' The retry happens only when no key matched; a key with no arrangement rows gives an
        ' empty list and no retry. Lengths of 0 or less also enter here, and a zero length makes
        ' the CInt below throw.
        If res Is Nothing AndAlso length < 1000 Then
            'Verdopplung durch Multiplikator wenn Hit kleiner 1000
            Dim multiplikator = CInt(1000 / dataElement.Length)
            barCount = barCount * multiplikator
            csbCount = csbCount * multiplikator
            length = length * multiplikator
            res = getCsbPlanPositions(mainType, insulatingWidthName, barCount, csbCount, barDiameter, length)
            If res IsNot Nothing Then
                ' Integer division keeps the first Count \ multiplikator positions in the A.Index
                ' order of the query, so a plan of 5 positions with multiplier 2 keeps 2.
                res = res.Take(res.Count \ multiplikator).ToList
            End If
        End If

        Return res
    End Function

    ''' <summary>
    ''' Finds the plan key for the given values, falling back once to insulating width ALL, then
    ''' returns that key's positions ordered by A.Index. Returns Nothing only when no key matches
    ''' under either name.
    ''' </summary>
    Private Function getCsbPlanPositions(ByVal mainType As String,
                                         ByVal insulatingWidthName As String,
                                         ByVal barCount As Integer,
                                         ByVal csbCount As Integer,
                                         ByVal barDiameter As Double,
                                         ByVal length As Double) As List(Of PlanPosition)

        Dim sql =
            "SELECT K.Id " &
            "FROM (TAB_CSB_PLAN_KEYS K INNER JOIN TAB_INSULATING_TYPE IT On (K.InsulatingTypeId = IT.ID)) INNER JOIN TAB_HIT_MAIN_TYPES MT ON (K.MainTypeId = MT.ID) " &
            "WHERE (MT.Name = ?) AND " &
            "(IT.Name = ?) AND " &
            "(K.BarCount = ?) AND " &
            "(K.CsbCount = ?) AND " &
            "(K.BarDiameter = ?) AND " &
            "(K.Length = ?)"

        Dim command = New OleDbCommand(sql, _connection) With {
            .CommandType = CommandType.Text
        }
        ' OleDb binds parameters by position, not by name, so these Add calls must stay in the
        ' order of the question marks in the SQL.
        command.Parameters.AddWithValue("@mainType", mainType)
        command.Parameters.AddWithValue("@insulatingWidthName", insulatingWidthName)
        command.Parameters.AddWithValue("@barCount", barCount)
        command.Parameters.AddWithValue("@csbCount", csbCount)
        command.Parameters.AddWithValue("@barDiameter", barDiameter)
        command.Parameters.AddWithValue("@length", length)

        Dim planKeys = execute(command)

        ' A name that is already ALL, in any letter case, ends the search with Nothing. Otherwise
        ' one retry with ALL follows, so the recursion is at most one level deep.
        If planKeys Is Nothing OrElse planKeys.Rows.Count = 0 Then
            If String.Equals(insulatingWidthName, "ALL", StringComparison.InvariantCultureIgnoreCase) Then
                Return Nothing
            End If

            Return getCsbPlanPositions(mainType, "ALL", barCount, csbCount, barDiameter, length)
        End If

        ' Only the first matching key is used; further rows matching the same values are ignored.
        Dim keyId = CInt(planKeys.Rows(0)("Id"))
        Dim planPositions = New List(Of PlanPosition)()

        ' The key id is an Integer, so the formatted text holds digits only. The A.Index order
        ' fixes the sequence that callers add and that the length retry cuts short.
        sql = String.Format("SELECT XPosition, YPosition, Mirrored " &
                            "FROM TAB_CSB_PLAN_ARRANGEMENT A " &
                            "INNER JOIN TAB_CSB_PLAN_POSITIONS P " &
                            "ON P.Id = A.PositionId " &
                            "WHERE A.KeyId = {0} " &
                            "ORDER BY A.Index ", keyId)

        command = New OleDbCommand(sql, _connection) With {
            .CommandType = CommandType.Text
        }

        ' planKeys is reused for the position rows, since the key table is no longer needed.
        planKeys = execute(command)

        ' Each row becomes a PlanPosition; CDbl and CBool throw on a DBNull value in these
        ' columns.
        For i = 0 To planKeys.Rows.Count - 1
            planPositions.Add(New PlanPosition() With {
                              .XPosition = CDbl(planKeys.Rows(i)("XPosition")),
                              .YPosition = CDbl(planKeys.Rows(i)("YPosition")),
                              .Mirrored = CBool(planKeys.Rows(i)("Mirrored"))})
        Next

        ' An empty list is returned when the key has no arrangement rows.
        Return planPositions
    End Function
End Class
