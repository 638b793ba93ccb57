Imports SellaVia.Measurement
Imports SellaVia.Common
Imports SellaVia.Validating
Imports HIT.Project
Imports HIT.Contract
Imports System.ComponentModel
Imports FentaVan.Extensions

''' <summary>
''' Provides a base-class with common functionality of Kernels.
''' </summary>
Friend MustInherit Class ValidatingKernelBase
    Implements IValidatingKernel

    ''' <summary>
    ''' Raises if a validating message has been changed.
    ''' </summary>
    Public Event MessageListChanged As IValidatingKernel.MessageListChangedEventHandler Implements IValidatingKernel.MessageListChanged

    ''' <summary>
    ''' Must be assigned through MessageList before any validation runs, because
    ''' RefreshMessageList indexes and adds to it directly.
    ''' </summary>
    Protected _MessageList As List(Of IValidatingMessage)
    Protected IDList As List(Of Integer) = New List(Of Integer)()
    Protected propertyName As String
    Protected locPosition As HitPosition
    ''' <summary>
    ''' Read once when the kernel is created. Ranges are then looked up per design code and
    ''' geometry case on every check.
    ''' </summary>
    Protected ValidatingValues As IValidatingValues = Validating.ValidatingDataBaseAccess.ValidatingValues

    Protected locAppMeasureUnit As IHitMeasurementService

    ''' <summary>
    ''' These stay Nothing until SetCurrentUnits runs, and they stay Nothing for good if no
    ''' measure unit service is registered.
    ''' </summary>
    Protected CurrentMainLinearUnit As MeasurementUnit(Of Linear) = Nothing
    Protected CurrentSlabLinearUnit As MeasurementUnit(Of Linear) = Nothing
    Protected CurrentLineloadUnit As MeasurementUnit(Of LineLoad) = Nothing
    Protected CurrentLineMomentUnit As MeasurementUnit(Of LineMoment) = Nothing
    Protected CurrentDistributedloadUnit As MeasurementUnit(Of Distributedload) = Nothing

    Protected ReadOnly m_serviceContainer As IServiceProvider

    Public MustOverride Sub ToValidate(ByVal propertyName As String) Implements IValidatingKernel.ToValidate

    Public MustOverride Function ValidateCuttingVariant(ByVal cuttingElementVariant As System.Collections.Generic.IList(Of ICuttingElement)) As Boolean Implements IValidatingKernel.ValidateCuttingVariant

    Public Sub New(ByVal serviceContainer As IServiceProvider)
        m_serviceContainer = serviceContainer.ThrowIfNull("serviceContainer")

        locAppMeasureUnit = m_serviceContainer.GetService(Of IMeasureUnitService)()

        If Not locAppMeasureUnit Is Nothing Then

            ' The handler is attached only when the service exists, so unit changes are
            ' tracked only in that case.
            AddHandler locAppMeasureUnit.MeasureUnitChanged, AddressOf locAppMeasureUnit_MeasureUnitChanged

            ' Fill Units based on user settings on beginning
            SetCurrentUnits()
        End If
    End Sub

    ' Defining our Error Message-List.
    Public Overridable Property MessageList() As System.Collections.Generic.List(Of IValidatingMessage) Implements IValidatingKernel.MessageList, IValidationKernel.MessageList
        Get
            Return _MessageList
        End Get
        Set(ByVal value As System.Collections.Generic.List(Of IValidatingMessage))
            _MessageList = value
        End Set
    End Property

    ''' <summary>
    ''' Must run before CodeName or CaseName is read, since both dereference locPosition. The
    ''' factory calls it on every GetValidatingKernel, so the kernel always points at the
    ''' current model.
    ''' </summary>
    Public Overridable Sub Init()
        Dim locVisCon As IViewController = m_serviceContainer.GetService(Of IViewController)()
        locPosition = locVisCon.Model
    End Sub

    Protected ReadOnly Property CodeName() As String
        Get
            Return locPosition.GeneralStatements.DesignCode
        End Get
    End Property

    Protected ReadOnly Property CaseName() As String
        Get
            Return locPosition.Geometry.GeometryCase
        End Get
    End Property

    ''' <summary>
    ''' Updates the global-list of validation-messages.
    ''' </summary>
    ''' <param name="message"></param>
    ''' <param name="id"></param>
    ''' <remarks></remarks>
    Protected Sub RefreshMessageList(message As IValidatingMessage, id As Integer)
        ' Messages are keyed by the id as a string, and only the first entry with a matching
        ' ID is considered.
        Dim locNr As Integer = -1
        Dim locID As String = id.ToString()

        For i = 0 To _MessageList.Count - 1
            If (_MessageList(i)).ID.Equals(locID) Then
                locNr = i
                Exit For
            End If
        Next

        ' A Nothing message removes an existing entry. If there is no existing entry, nothing
        ' happens and no event fires.
        If locNr > -1 And message Is Nothing Then
            Dim tmpMsg As IValidatingMessage = _MessageList(locNr)
            _MessageList.RemoveAt(locNr)
            OnMessageListChanged(tmpMsg, "Remove")
        ElseIf locNr > -1 AndAlso Not message.Text.Equals(_MessageList(locNr).Text) Then
            Dim tmpMsg As IValidatingMessage = _MessageList(locNr)
            _MessageList.RemoveAt(locNr)
            _MessageList.Insert(locNr, message)
            ' The "Changed" event carries the replaced message, not the new one.
            OnMessageListChanged(tmpMsg, "Changed")
        ElseIf locNr < 0 And Not message Is Nothing Then
            _MessageList.Add(message)
            OnMessageListChanged(message, "Add")
        End If
    End Sub

    ''' <summary>
    ''' Fires the MessageListChanged-event
    ''' </summary>
    ''' <remarks></remarks>
    Protected Sub OnMessageListChanged(ByVal message As IValidatingMessage, ByVal action As String)

        RaiseEvent MessageListChanged(Me, New MessageListEventArgs(message, action))
    End Sub

    ''' <summary>
    ''' Compares the given values with the given low- and up-boundary values.
    ''' a= 12 and b = [10, 20] then it returns 'True'
    ''' </summary>
    ''' <param name="value"></param>
    ''' <param name="min"></param>
    ''' <param name="max"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function RangeCheck(Of T)(value As T, min As T, max As T) As Boolean

        Dim passed As Boolean
        Dim locValue As Double = Convert.ToDouble(value)
        Dim locMin As Double = Convert.ToDouble(min)
        Dim locMax As Double = Convert.ToDouble(max)

        ' Both bounds are inclusive with a tolerance of 0.0001. For [10, 20], the value
        ' 20.00005 passes and 20.0002 fails.
        If locValue - locMax > 0.0001 Or locValue - locMin < -0.0001 Then
            passed = FALSE
        Else
            passed = TRUE
        End If

        Return passed
    End Function

    ''' <summary>
    ''' Checks if the given value is out of the interval and refresh the global validation-list if necessary. This function does not support unit conversion, in case of 'lengthDependentUnit' use the overload.
    ''' </summary>
    ''' <param name="value"></param>
    ''' <param name="id"></param>
    ''' <param name="propertyID"></param>
    ''' <param name="preText"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function ValidatingRange(Of T)(value As T, id As Integer, propertyID As String, preText As String) As Boolean
        Dim locMessage As IValidatingMessage = Nothing
        Dim locMin As T
        Dim locMax As T

        Dim passed As Boolean = True

        ' Get range from data-base.
        ValidatingValues.GetRange(Of T)(propertyID, CodeName, CaseName, locMin, locMax)

        ' The text shows the raw values with an empty unit symbol. The error status may be
        ' turned into a warning by GetStatus.
        If Not RangeCheck(Of T)(value, locMin, locMax) Then
            locMessage = New ValidatingMessage(id.ToString(), GetStatus(Status.Error), String.Format(My.Resources.RangeOfValueFormatString, preText, locMin, locMax, "", value))
            locMessage.Token = New ValidatingMessageToken(propertyName)
            passed = FALSE
        End If

        ' Check if same ID already exists in 'ValidationList'.
        RefreshMessageList(locMessage, id)

        Return passed
    End Function

    ''' <summary>
    ''' Checks if the given value is out of the interval and refresh the global validation-list if necessary. This function supports unit conversion.
    ''' </summary>
    ''' <param name="value"></param>
    ''' <param name="unit"></param>
    ''' <param name="id"></param>
    ''' <param name="propertyID"></param>
    ''' <param name="preText"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function ValidatingRange(Of T)(value As T, unit As MeasurementUnit, id As Integer, propertyID As String, preText As String) As Boolean
        ' An index of -1 selects the plain token instead of the index token.
        Return ValidatingRange(Of T)(value, unit, id, propertyID, preText, -1)
    End Function

    ''' <summary>
    ''' Checks if the given value is out of the interval and refresh the global validation-list if necessary. This function supports unit conversion.
    ''' </summary>
    ''' <param name="value"></param>
    ''' <param name="unit"></param>
    ''' <param name="id"></param>
    ''' <param name="propertyID"></param>
    ''' <param name="preText"></param>
    ''' <param name="index"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function ValidatingRange(Of T)(value As T, unit As MeasurementUnit, id As Integer, propertyID As String, preText As String, index As Integer) As Boolean
        Dim locMessage As IValidatingMessage = Nothing
        Dim locMin As T
        Dim locMax As T

        Dim locDefaultUnitMin As Double
        Dim locDefaultUnitMax As Double
        Dim locDefaultUnitValue As Double

        Dim passed As Boolean = True

        ' Get range from data-base.
        ValidatingValues.GetRange(Of T)(propertyID, CodeName, CaseName, locMin, locMax)

        ' The check compares the values as stored. Conversion below only affects the message
        ' text.
        If Not RangeCheck(Of T)(value, locMin, locMax) Then

            ' ConvertUnit treats the stored values as mm, kN/m, kNm/m or kN/m² and converts
            ' them to the given display unit.
            locDefaultUnitValue = Convert.ToDouble(ConvertUnit(Of T)(value, unit))
            locDefaultUnitMax = Convert.ToDouble(ConvertUnit(Of T)(locMax, unit))
            locDefaultUnitMin = Convert.ToDouble(ConvertUnit(Of T)(locMin, unit))
            ' The bounds use "0.##" only if both are shorter than 6 characters. For example,
            ' 999.9 stays as it is, but 123.45 switches both bounds to E2 (125000 becomes
            ' 1.25E+005). The value itself always uses "0.##".
            If String.Format("{0:0.##}", locDefaultUnitMin).Length < 6 And String.Format("{0:0.##}", locDefaultUnitMax).Length < 6 Then
                locMessage = New ValidatingMessage(id.ToString(), GetStatus(Status.Error), String.Format(My.Resources.RangeOfValueFormatString, preText, locDefaultUnitMin.ToString("0.##"), locDefaultUnitMax.ToString("0.##"), unit.Symbol, locDefaultUnitValue.ToString("0.##")))
            Else
                locMessage = New ValidatingMessage(id.ToString(), GetStatus(Status.Error), String.Format(My.Resources.RangeOfValueFormatString, preText, locDefaultUnitMin.ToString("E2"), locDefaultUnitMax.ToString("E2"), unit.Symbol, locDefaultUnitValue.ToString("0.##")))
            End If

            ' An index of 0 or more lets the message point at one item of a collection
            ' property.
            If (index < 0) Then
                locMessage.Token = New ValidatingMessageToken(propertyName)
            Else
                locMessage.Token = New ValidatingMessageIndexToken(propertyName, index)
            End If


            passed = FALSE
        End If

        ' Check if same ID already exists in 'ValidationList'.
        RefreshMessageList(locMessage, id)

        Return passed
    End Function

    ''' <summary>
    ''' Converts the given value from its original to the current units.
    ''' </summary>
    ''' <param name="value"></param>
    ''' <param name="unit"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function ConvertUnit(Of T)(value As T, unit As MeasurementUnit) As T
        ' The source unit is fixed per quantity. Any unit type other than the four listed
        ' throws.
        Dim locValue As Double = Convert.ToDouble(value)
        Dim locConvValue As Object

        If TypeOf unit Is MeasurementUnit(Of Linear) Then
            locConvValue = MeasurementBase(Of Linear, MeasurementUnit(Of Linear)).Convert(locValue, Linear.mm, CType(unit, MeasurementUnit(Of Linear)))
        ElseIf TypeOf unit Is MeasurementUnit(Of Lineload) Then
            locConvValue = MeasurementBase(Of Lineload, MeasurementUnit(Of Lineload)).Convert(locValue, Lineload.kN_m, CType(unit, MeasurementUnit(Of Lineload)))
        ElseIf TypeOf unit Is MeasurementUnit(Of LineMoment) Then
            locConvValue = MeasurementBase(Of LineMoment, MeasurementUnit(Of LineMoment)).Convert(locValue, LineMoment.kNm_m, CType(unit, MeasurementUnit(Of LineMoment)))
        ElseIf TypeOf unit Is MeasurementUnit(Of Distributedload) Then
            locConvValue = MeasurementBase(Of Distributedload, MeasurementUnit(Of Distributedload)).Convert(locValue, Distributedload.kN_m2, CType(unit, MeasurementUnit(Of Distributedload)))
        Else
            Throw New Exception(String.Format(My.Resources.MeasurementUnitNotImplementedFormatString, unit.Symbol))
        End If

        Return locConvValue
    End Function

    Private Sub locAppMeasureUnit_MeasureUnitChanged(ByVal sender As Object, ByVal e As EventArgs)
        ' Check if unit is set at Form-Load, because MeasureUnit Changed event might be fired without any measureUnit in this-case.
        If Not (CurrentMainLinearUnit Is Nothing Or CurrentSlabLinearUnit Is Nothing) Then
            ' Fill Units on change
            SetCurrentUnits()
        End If
    End Sub


    ''' <summary>
    ''' Only Errors is downgraded, and only when the plus service exists, is enabled and has
    ''' IsErrorAsWarning set. The service is looked up on every call, so a toggle applies to the
    ''' next validation.
    ''' </summary>
    Protected Function GetStatus(ByVal intentionalStatus As Status) As Status

        Dim plusService As IPlusService = m_serviceContainer.GetService(Of IPlusService)()

        If intentionalStatus = Status.Error AndAlso Not plusService Is Nothing AndAlso plusService.Enabled AndAlso plusService.IsErrorAsWarning Then
            Return Status.Warning
        Else
            Return intentionalStatus
        End If

    End Function

    ''' <summary>
    ''' Set current code-specific units for length and lineload.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetCurrentUnits()
        ' This is only reached after locAppMeasureUnit was found to be non-Nothing.
        CurrentMainLinearUnit = locAppMeasureUnit.MainLinearUnit
        CurrentSlabLinearUnit = locAppMeasureUnit.SlabLinearUnit
        CurrentLineloadUnit = locAppMeasureUnit.LineloadUnit
        CurrentLineMomentUnit = locAppMeasureUnit.LineMomentUnit
        CurrentDistributedloadUnit = locAppMeasureUnit.DistributedloadUnit
    End Sub

End Class
