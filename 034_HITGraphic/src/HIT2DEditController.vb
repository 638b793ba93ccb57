' Lets a 2D editor read and overwrite one numeric value of the current HitPosition at a time,
' chosen by an ID string and an optional Tag. The constructor attaches the instance to the view
' controller and fetches the measurement service, and ModelPropertyChanged caches the position.
' Init then picks the target object and property, fixes the unit the value is expressed in, and
' formats the current value into _Value. SetValue parses the user's text and writes it back
' through reflection, so Init must run before every SetValue and a position must already be
' cached.
Imports FentaVan.Extensions
Imports SellaVia.Common
Imports SellaVia.FEM
Imports SellaVia.Measurement
Imports SellaVia.ViewGraphic
Imports HIT.Project

''' <summary>
''' Rules for Main Model Maps to <see cref="SellaVia.Common.IView"/> during initialization
''' </summary>
Public Class HIT2DEditController
    Implements IEditController, IView

#Region "Private Fields"

    Private _Caption As String = String.Empty
    Private _Value As String = String.Empty
    Private _HasError As Boolean = False
    Private _Message As String = String.Empty
    Private _UnitSymbol As String = String.Empty
    Private _ViewController As IViewController
    Private _locPosition As HitPosition
    Private _locAppMeasureUnit As IHitMeasurementService
    Private _CurrentUnit As MeasurementUnit
    ''' <summary>
    ''' This is the target of the current edit. The property is looked up by name on the runtime
    ''' type of _CurrentUnitObject and is read and written with _CurrentUnit as its single index
    ''' argument, so it must take exactly one index parameter that accepts that unit.
    ''' </summary>
    Private _CurrentMeasurementUnitPropertyInfo As System.Reflection.PropertyInfo = Nothing
    Private _CurrentUnitObject As Object = Nothing
    Private ReadOnly m_serviceContainer As IServiceProvider
    ''' <summary>
    ''' This optional adjustment is applied to a parsed value before it is written. Init clears it
    ''' and assigns it only when a Bearing_B part matches the Tag.
    ''' </summary>
    Private _RoundingRule As Func(Of Double, Double) = Nothing

#End Region 'Private Fields

#Region "Public Constructors"

    Public Sub New(ByVal serviceContainer As IServiceProvider)
        m_serviceContainer = serviceContainer.ThrowIfNull("serviceContainer")
        ' Subscribing to the LocatinController
        _ViewController = serviceContainer.GetService(Of IViewController)
        ' _locPosition is assigned only in ModelPropertyChanged, so any Init case that reads the
        ' position relies on an "IModel" notification having arrived first; otherwise it
        ' dereferences Nothing.
        _ViewController.Attach(Me)
        _locAppMeasureUnit = serviceContainer.GetService(Of IHitMeasurementService)
    End Sub

#End Region 'Public Constructors

#Region "Public Properties"

    ''' <summary>
    ''' Together with Message, this reports the outcome of the last SetValue call, and both keep
    ''' their values until the next SetValue.
    ''' </summary>
    Public ReadOnly Property HasError As Boolean Implements IEditController.HasError
        Get
            Return _HasError
        End Get
    End Property

    Public ReadOnly Property Message As String Implements IEditController.Message
        Get
            Return _Message
        End Get
    End Property

#End Region 'Public Properties

#Region "Public Methods"

    Public Function GetCaption() As String Implements IEditController.GetCaption
        Return _Caption
    End Function

    Public Function GetValue() As String Implements IEditController.GetValue
        Return _Value
    End Function

    Public Function SetValue(value As String) As Boolean Implements IEditController.SetValue
        Dim dblResult As Double
        ' Double.TryParse without a culture argument uses the current culture, so under a German
        ' culture "2,5" parses to 2.5 while "2.5" reads as 25. Text that parses but has no target
        ' property still returns True without writing anything.
        If Double.TryParse(value, dblResult) Then
            If Not _CurrentMeasurementUnitPropertyInfo Is Nothing Then
                Dim aval() As Object = {_CurrentUnit}
                ' Rounding runs on the number as entered in _CurrentUnit, before it reaches the
                ' setter.
                If Not _RoundingRule Is Nothing Then
                    dblResult = _RoundingRule(dblResult)
                End If
                _CurrentMeasurementUnitPropertyInfo.SetValue(_CurrentUnitObject, dblResult, aval)
            End If
            _Message = String.Empty
            _HasError = False
            ' Clearing the property makes each edit one-shot: a second SetValue without a new Init
            ' parses and returns True but writes nothing.
            _CurrentMeasurementUnitPropertyInfo = Nothing
            Return True
        Else
            ' On a parse failure the target and rounding rule stay set, so the caller can retry
            ' SetValue with corrected text.
            _Message = "Falsches Zahlenformat"
            _HasError = True
            Return False
        End If
    End Function

    Public Function GetUnitSymbol() As String Implements IEditController.GetUnitSymbol
        Return _UnitSymbol
    End Function

    Public Sub Init(ByVal ID As String, ByVal Tag As Object) Implements IEditController.Init

        ' Target, rounding rule and unit are reset before the Select so nothing from the previous
        ' edit leaks in. _Caption and _Value are not reset, so an ID matching no case keeps them
        ' from the prior call, while the unit symbol falls back to the default linear unit.
        _CurrentUnit = m_serviceContainer.GetService(Of Hit2DMeasurementController).LinearUnit ' Defaultunit Linear
        _CurrentUnitObject = Nothing
        _CurrentMeasurementUnitPropertyInfo = Nothing
        _UnitSymbol = _CurrentUnit.Symbol
        _RoundingRule = Nothing

        ' Geometry cases take the component of the given type from the position and look the
        ' property up by name. GetProperty is case-sensitive, so ID "Lst" binds property "LSt". A
        ' name the type lacks yields Nothing, which skips loading the value.
        Select Case ID
            Case "L"
                _Caption = "L ="
                _CurrentUnitObject = _locPosition.Geometry.GetComponent(Of Case2SlabGeometrie)()
                _CurrentMeasurementUnitPropertyInfo = _CurrentUnitObject.GetType.GetProperty("L")
            Case "B"
                _Caption = "B ="
                _CurrentUnitObject = _locPosition.Geometry.GetComponent(Of Case2SlabGeometrie)()
                _CurrentMeasurementUnitPropertyInfo = _CurrentUnitObject.GetType.GetProperty("B")
            Case "Lkx"
                _Caption = "Lk,x ="
                _CurrentUnitObject = _locPosition.Geometry.GetComponent(Of Case5SlabGeometrie)()
                _CurrentMeasurementUnitPropertyInfo = _CurrentUnitObject.GetType.GetProperty("Lkx")
            Case "Lky"
                _Caption = "Lk,y ="
                _CurrentUnitObject = _locPosition.Geometry.GetComponent(Of Case5SlabGeometrie)()
                _CurrentMeasurementUnitPropertyInfo = _CurrentUnitObject.GetType.GetProperty("Lky")
            Case "Lk"
                _Caption = "Lk ="
                _CurrentUnitObject = _locPosition.Geometry.GetComponent(Of Case3SlabGeometrie)()
                _CurrentMeasurementUnitPropertyInfo = _CurrentUnitObject.GetType.GetProperty("Lk")
            Case "Lst"
                _Caption = "LSt ="
                _CurrentUnitObject = _locPosition.Geometry.GetComponent(Of Case6SlabGeometrie)()
                _CurrentMeasurementUnitPropertyInfo = _CurrentUnitObject.GetType.GetProperty("LSt")
            Case "h"
                _Caption = "h ="
                _CurrentUnitObject = _locPosition.Geometry.GetComponent(Of hHitGeometry)()
                _CurrentMeasurementUnitPropertyInfo = _CurrentUnitObject.GetType.GetProperty("h")
            Case "v"
                _Caption = "v ="
                _CurrentUnitObject = _locPosition.Geometry.GetComponent(Of hHitGeometry)()
                _CurrentMeasurementUnitPropertyInfo = _CurrentUnitObject.GetType.GetProperty("v")
            Case "Bearing_dB"
                _Caption = "delta B ="
                ' Tag must hold the hash code of the part being edited. Integer.Equals(Object) is
                ' True only for a boxed Integer of equal value, so a Tag of another type, such as
                ' a Long, matches no part. With no match, _CurrentUnitObject stays Nothing from
                ' the reset and Init returns before loading a value.
                Dim b = _locPosition.Bearing.GetComponent(Of HitBearingBase)()
                For i As Integer = 0 To b.XBearingParts.Count - 1
                    Dim hash = b.XBearingParts(i).GetHashCode
                    If hash.Equals(Tag) Then
                        _CurrentUnitObject = b.XBearingParts(i)
                        Exit For
                    End If
                Next
                If _CurrentUnitObject Is Nothing Then Exit Sub
                _CurrentMeasurementUnitPropertyInfo = _CurrentUnitObject.GetType.GetProperty("x0")
            Case "Bearing_B"
                _Caption = "B ="
                ' defined correct _CurrentUnitObject undconst. correct _CurrentUnit
                Dim b = _locPosition.Bearing.GetComponent(Of HitBearingBase)()
                For i As Integer = 0 To (b.XBearingParts.Count - 1)
                    Dim hash = b.XBearingParts(i).GetHashCode
                    If hash.Equals(Tag) Then
                        ' Only this bearing case installs a rounding rule, and only when a part
                        ' matched, so lengths entered here are snapped by
                        ' RoundingRule_MultipleOf250mm.
                        _RoundingRule = AddressOf RoundingRule_MultipleOf250mm
                        _CurrentUnitObject = b.XBearingParts(i)
                        Exit For
                    End If
                Next
                If _CurrentUnitObject Is Nothing Then Exit Sub
                _CurrentMeasurementUnitPropertyInfo = _CurrentUnitObject.GetType.GetProperty("l")
            Case "Bearing_dL"
                _Caption = "delta L ="
                ' The delta L and L cases search the Y parts of a HitBearingCase3, using the same
                ' hash match as the X-part cases above.
                Dim b = _locPosition.Bearing.GetComponentObject(Of HitBearingCase3)()
                For i As Integer = 0 To (b.YBearingParts.Count - 1)
                    Dim hash = b.YBearingParts(i).GetHashCode
                    If hash.Equals(Tag) Then
                        _CurrentUnitObject = b.YBearingParts(i)
                        Exit For
                    End If
                Next
                If _CurrentUnitObject Is Nothing Then Exit Sub
                _CurrentMeasurementUnitPropertyInfo = _CurrentUnitObject.GetType.GetProperty("x0")

            Case "Bearing_L"
                _Caption = "L ="

                ' defined correct _CurrentUnitObject undconst. correct _CurrentUnit
                Dim b = _locPosition.Bearing.GetComponentObject(Of HitBearingCase3)()
                For i As Integer = 0 To (b.YBearingParts.Count - 1)
                    Dim hash = b.YBearingParts(i).GetHashCode
                    If hash.Equals(Tag) Then
                        _CurrentUnitObject = b.YBearingParts(i)
                        Exit For
                    End If
                Next
                If _CurrentUnitObject Is Nothing Then Exit Sub
                _CurrentMeasurementUnitPropertyInfo = _CurrentUnitObject.GetType.GetProperty("l")
            Case "b_right"
                _Caption = "b ="

                ' defined correct _CurrentUnitObject undconst. correct _CurrentUnit
                Dim b = _locPosition.Bearing.GetComponentObject(Of HitBearingCase3)()
                ' When no Y part matches the Tag, the edit falls back to the Width of the
                ' bearing's HeightOffsetParallelToY object. Only when that is also Nothing does
                ' Init return without a target.
                If b Is Nothing Then Exit Sub
                For i As Integer = 0 To (b.YBearingParts.Count - 1)
                    Dim hash = b.YBearingParts(i).GetHashCode
                    If hash.Equals(Tag) Then
                        _CurrentUnitObject = b.YBearingParts(i)

                        Exit For
                    End If
                Next
                If _CurrentUnitObject IsNot Nothing Then
                    _CurrentMeasurementUnitPropertyInfo = _CurrentUnitObject.GetType.GetProperty("HeightOffsetWidth")
                    Exit Sub
                End If
                _CurrentUnitObject = b.HeightOffsetParallelToY
                If _CurrentUnitObject Is Nothing Then Exit Sub
                _CurrentMeasurementUnitPropertyInfo = _CurrentUnitObject.GetType.GetProperty("Width")
            ' Same lookup and fallback as b_right; only the caption differs.
            Case "b_left"
                _Caption = "bx ="

                ' defined correct _CurrentUnitObject undconst. correct _CurrentUnit
                Dim b = _locPosition.Bearing.GetComponentObject(Of HitBearingCase3)()
                If b Is Nothing Then Exit Sub
                For i As Integer = 0 To (b.YBearingParts.Count - 1)
                    Dim hash = b.YBearingParts(i).GetHashCode
                    If hash.Equals(Tag) Then
                        _CurrentUnitObject = b.YBearingParts(i)

                        Exit For
                    End If
                Next
                If _CurrentUnitObject IsNot Nothing Then
                    _CurrentMeasurementUnitPropertyInfo = _CurrentUnitObject.GetType.GetProperty("HeightOffsetWidth")
                    Exit Sub
                End If
                _CurrentUnitObject = b.HeightOffsetParallelToY
                If _CurrentUnitObject Is Nothing Then Exit Sub
                _CurrentMeasurementUnitPropertyInfo = _CurrentUnitObject.GetType.GetProperty("Width")
            ' This case mirrors b_right in the X direction: X parts are matched first, and then
            ' HeightOffsetParallelToX supplies the Width.
            Case "b_behind"
                _Caption = "bx ="

                ' defined correct _CurrentUnitObject undconst. correct _CurrentUnit
                Dim b = _locPosition.Bearing.GetComponentObject(Of HitBearingBase)()
                For i As Integer = 0 To (b.XBearingParts.Count - 1)
                    Dim hash = b.XBearingParts(i).GetHashCode
                    If hash.Equals(Tag) Then
                        _CurrentUnitObject = b.XBearingParts(i)

                        Exit For
                    End If
                Next
                If _CurrentUnitObject IsNot Nothing Then
                    _CurrentMeasurementUnitPropertyInfo = _CurrentUnitObject.GetType.GetProperty("HeightOffsetWidth")
                    Exit Sub
                End If
                _CurrentUnitObject = b.HeightOffsetParallelToX
                If _CurrentUnitObject Is Nothing Then Exit Sub
                _CurrentMeasurementUnitPropertyInfo = _CurrentUnitObject.GetType.GetProperty("Width")
            ' Load cases replace the default linear unit after choosing the property. The value
            ' below is therefore read, and later written, in the distributed-load, line-load or
            ' line-moment unit from the measurement service.
            Case "gk"
                _Caption = "gk ="
                _CurrentUnitObject = _locPosition.Loads.GetComponent(Of LoadsCase4To6)()
                _CurrentMeasurementUnitPropertyInfo = _CurrentUnitObject.GetType.GetProperty("gSlab")
                _CurrentUnit = _locAppMeasureUnit.DistributedloadUnit
            Case "gCover"
                _Caption = "g Cover ="
                _CurrentUnitObject = _locPosition.Loads.GetComponent(Of LoadsCase4To6)()
                _CurrentMeasurementUnitPropertyInfo = _CurrentUnitObject.GetType.GetProperty("gCover")
                _CurrentUnit = _locAppMeasureUnit.DistributedloadUnit
            Case "p"
                _Caption = "p ="
                _CurrentUnitObject = _locPosition.Loads.GetComponent(Of LoadsCase4To6)()
                _CurrentMeasurementUnitPropertyInfo = _CurrentUnitObject.GetType.GetProperty("p")
                _CurrentUnit = _locAppMeasureUnit.DistributedloadUnit
            Case "s0"
                _Caption = "s0 ="
                _CurrentUnitObject = _locPosition.Loads.GetComponent(Of SnowLoad)()
                _CurrentMeasurementUnitPropertyInfo = _CurrentUnitObject.GetType.GetProperty("s0")
                _CurrentUnit = _locAppMeasureUnit.DistributedloadUnit
            Case "gBal"
                _Caption = "gBal ="
                _CurrentUnitObject = _locPosition.Loads.GetComponent(Of LoadsCase4To6)()
                _CurrentMeasurementUnitPropertyInfo = _CurrentUnitObject.GetType.GetProperty("gBal")
                _CurrentUnit = _locAppMeasureUnit.LineloadUnit
            Case "mR"
                _Caption = "mR ="
                _CurrentUnitObject = _locPosition.Loads.GetComponent(Of LoadsCase4To6)()
                _CurrentMeasurementUnitPropertyInfo = _CurrentUnitObject.GetType.GetProperty("mR")
                _CurrentUnit = _locAppMeasureUnit.LineMomentUnit
            Case "qEx"
                _Caption = "q ex ="
                Dim b As LoadsCase4To6 = _locPosition.Loads.GetComponent(Of LoadsCase4To6)()
                For i As Integer = 0 To b.ExtraLineLoadList.Count - 1
                    Dim hash = b.ExtraLineLoadList(i).GetHashCode
                    If hash.Equals(Tag) Then
                        _CurrentUnitObject = b.ExtraLineLoadList(i)
                        Exit For
                    End If
                Next
                ' If no extra line load matches the Tag, no property is set and no value is
                ' loaded, but the unit is still switched to the line-load unit.
                If _CurrentUnitObject IsNot Nothing Then _CurrentMeasurementUnitPropertyInfo = _CurrentUnitObject.GetType.GetProperty("q")
                _CurrentUnit = _locAppMeasureUnit.LineloadUnit

            Case "HT_DL_Margin"
                _Caption = "distance ="
                ' CType to a class returns Nothing for a Nothing Tag, which skips the branch, but
                ' throws InvalidCastException for a Tag of an unrelated type. The Tag object
                ' itself then becomes the edit target, measured in the slab linear unit.
                If CType(Tag, HTElementPart) IsNot Nothing Then
                    _CurrentUnitObject = Tag
                    _CurrentMeasurementUnitPropertyInfo = _CurrentUnitObject.GetType.GetProperty("Margin")
                End If

                _CurrentUnit = _locAppMeasureUnit.SlabLinearUnit
            ' Same handling as HT_DL_Margin, applied to transport anchor parts.
            Case "TA_DL_Margin"
                _Caption = "distance ="
                If CType(Tag, TransportAnchorPart) IsNot Nothing Then
                    _CurrentUnitObject = Tag
                    _CurrentMeasurementUnitPropertyInfo = _CurrentUnitObject.GetType.GetProperty("Margin")
                End If

                _CurrentUnit = _locAppMeasureUnit.SlabLinearUnit
        End Select

        ' The current value is read through the same indexed getter with the chosen unit,
        ' converted with CDbl and formatted with the format string the measurement service gives
        ' for that unit. The symbol is updated only here, so cases without a property keep the
        ' default linear symbol.
        If Not _CurrentMeasurementUnitPropertyInfo Is Nothing Then
            Dim aval() As Object = {_CurrentUnit}
            Dim Format = _locAppMeasureUnit.Format(_CurrentUnit)
            _Value = CDbl(_CurrentMeasurementUnitPropertyInfo.GetValue(_CurrentUnitObject, aval)).ToString(Format)
            _UnitSymbol = _CurrentUnit.Symbol
        End If
    End Sub

    Public Sub ModelPropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Implements IView.ModelPropertyChanged
        ' Only the "IModel" notification is handled, and other property names leave the cached
        ' position unchanged. CType throws if the view controller's model is not a HitPosition.
        Select Case e.PropertyName
            Case "IModel"
                _locPosition = CType(_ViewController.Model, HitPosition)
        End Select
    End Sub

#End Region 'Public Methods

#Region "Private Methods"

    ''' <summary>
    ''' Returns a Value adjusted to 250 mm If original Values has Unit in Inch
    ''' </summary>
    ''' <param name="value"></param>
    ''' <returns></returns>
    ''' <remarks>
    ''' Each dimension of Pedestal and Pad Foundation with unit in inch is required as a multiple of 250 mm.
    ''' </remarks>
    Private Function RoundingRule_MultipleOf250mm(ByVal value As Double) As Double
        ' This checks the slab linear unit, not _CurrentUnit. When that unit is inch the value,
        ' entered in _CurrentUnit, is snapped; for any other slab unit it is returned unchanged.
        If _locAppMeasureUnit.SlabLinearUnit.Name = Linear.Inch.Name Then
            ' convert the entered value to mm
            Dim mm = Linear.Convert(value, _CurrentUnit, Linear.mm)

            ' Worked example with _CurrentUnit in inches: 99 in is 2514.6 mm, and its remainder of
            ' 14.6 falls in the lower band, so it snaps down to 2500 mm, about 98.43 in. 2740 mm
            ' has a remainder of 240, so it snaps up to 2750 mm. Any remainder between 25.401 and
            ' 224.599 leaves the value as entered.
            Dim remainder As Double = mm Mod 250
            ' +/- 1 inch Toleranz
            If remainder >= 224.599 Then
                mm = (Math.Floor(mm / 250) + 1) * 250
                value = Linear.Convert(mm, Linear.mm, _CurrentUnit)
            ElseIf remainder <= 25.401 Then
                mm = (Math.Floor(mm / 250)) * 250
                value = Linear.Convert(mm, Linear.mm, _CurrentUnit)
            End If

        End If
        Return value

    End Function

#End Region 'Private Methods

End Class
