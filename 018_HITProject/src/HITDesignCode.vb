' Keeps the current design code and the list of codes that can be chosen. The constructor builds
' that list once, by reflection over its own assembly, in ascending HitDesignCodeAttribute.Range
' order. SetCodeAsString and the Code setter then pick from that list. Each change raises
' DesignCodeChanged and stores the code ID in the settings; when the option asks for it, the
' change also copies the code's units onto the measurement service. OnContainerLoadFinished must
' run once the container is built: it fetches the two services the setter uses and restores the
' stored code ID.
Imports SellaVia
Imports SellaVia.Common
Imports HIT.Contract
Imports SellaVia.Resources
Imports SellaVia.Services
Imports System.Reflection
Imports FentaVan.Extensions

Public Class HITDesignCode
    Implements IDesignCodeService
    Implements IDelayLoadService

    ''' <summary>
    ''' Only the constructor fills this list, and it keeps it in ascending Range order.
    ''' AvailableCodes returns this same list object.
    ''' </summary>
    Private mAvailableCodes As New List(Of IDesignCode)
    Public ReadOnly Property AvailableCodes() As List(Of Common.IDesignCode) Implements IDesignCodeService.AvailableCodes
        Get
            Return Me.mAvailableCodes
        End Get
    End Property

    ''' <summary>
    ''' Stays Nothing until the first assignment, for example when OnContainerLoadFinished restores
    ''' a stored ID.
    ''' </summary>
    Private mCode As IDesignCode = Nothing
    ''' <summary>
    ''' Both services are assigned together in OnContainerLoadFinished. Before that, the setter
    ''' skips the unit copy because m_optionService is Nothing.
    ''' </summary>
    Private m_optionService As HIT.Contract.IOptionsService = Nothing
    Private m_measurementService As IHitMeasurementService = Nothing
    Public Property Code() As IDesignCode Implements IDesignCodeService.Code
        Get
            Return mCode

        End Get
        Set(ByVal value As IDesignCode)
            ' The test compares references, so assigning the instance already held raises no
            ' event, writes no setting and leaves the units alone.
            If Not Me.mCode Is value Then
                mCode = value
                Me.OnDesignCodeChanged()
                'also change measure units
                If Not IsNothing(m_optionService) Then
                    ' Units are copied only while this option is on. The unit properties are read
                    ' through the DesignCode class, so the new code has to be one.
                    If m_optionService.SetMeasurementsOnDesignCodeChange.Value Then
                        With CType(mCode, DesignCode)
                            m_measurementService.hHITLinearUnit = .hHITLinearUnit
                            m_measurementService.MainLinearUnit = .MainLinearUnit
                            m_measurementService.SlabLinearUnit = .SlabLinearUnit
                            m_measurementService.LineloadUnit = .LineloadUnit
                            m_measurementService.LineMomentUnit = .LineMomentUnit
                            m_measurementService.DistributedloadUnit = .DistributedloadUnit
                            m_measurementService.EModulUnit = .EModulUnit
                            m_measurementService.CvzSpringStiffnessUnit = .CvzSpringStiffnessUnit
                            m_measurementService.CmTorsionalStiffnessUnit = .CmTorsionalStiffnessUnit
                        End With
                    End If
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Linear search on ID. It returns the first match in Range order, or Nothing when no code has
    ''' that ID.
    ''' </summary>
    Function GetCode(ByVal codeID As String) As IDesignCodeEnabled
        For i As Integer = 0 To Me.mAvailableCodes.Count - 1
            If Me.mAvailableCodes(i).ID = codeID Then
                Return Me.mAvailableCodes(i)
            End If
        Next
        Return Nothing

    End Function
    ''' <summary>
    ''' Turns a legacy ID into its counterpart from the fixed table; several old IDs share one
    ''' target, and targets are returned as written. Any other ID, including a current one, yields
    ''' the first enabled code in Range order. The result is String.Empty when no code is enabled or
    ''' the list is empty.
    ''' </summary>
    Public Function GetNewerCodeID(ByVal oldCodeID As String) As String
        ''for upgrade

        Dim newCode As String = String.Empty
        Select Case oldCodeID
            Case "DIN", "DIN 1045-1", "DIN 1045-1 (2006)"
                newCode = "DIN 1045-1 HIT2"
            Case "SIA 162", "SIA 262"
                newCode = "SIA 262 HIT2"
            Case "BS"
                newCode = "BS HIT2"
            Case "BEL"
                newCode = "BEL HIT2"
            Case "CZ"
                newCode = "CZ HIT2"
            Case "SWE"
                newCode = "SWE HIT2"
            Case "PL"
                newCode = "PL HIT2"
            Case "ÖNorm01"
                newCode = "A HIT2"
            Case "NL"
                newCode = "NL HIT2"
            Case Else
                For i As Integer = 0 To Me.mAvailableCodes.Count - 1
                    If CType(Me.mAvailableCodes(i), IDesignCodeEnabled).Enabled Then
                        newCode = Me.mAvailableCodes(i).ID
                        Exit For
                    End If
                Next
        End Select
        Return newCode
    End Function

    ''' <summary>
    ''' An unknown ID does not fail; it selects the first code in the list, which has the lowest
    ''' Range. The method throws only when no codes were discovered at all.
    ''' </summary>
    Public Sub SetCodeAsString(ByVal newCode As String) Implements IDesignCodeService.SetCodeAsString
        For i As Integer = 0 To Me.mAvailableCodes.Count - 1
            If Me.mAvailableCodes(i).ID = newCode Then
                '0510修改
                Me.Code = Me.mAvailableCodes(i)
                Return

            End If
        Next
        '0510修改
        If Me.mAvailableCodes.Count > 0 Then
            Me.Code = Me.mAvailableCodes(0)
            Return
        End If
        Throw New Exception(String.Format("Code ""{0}"" not in List", newCode))
    End Sub

    Public ReadOnly Property Name() As String Implements SellaVia.Common.IService.Name
        Get
            Return Me.GetType.Name
        End Get
    End Property
    Public Event DesignCodeChanged As DesignCodeChangedHandler Implements SellaVia.Common.IDesignCodeService.DesignCodeChanged
    ''' <summary>
    ''' Scans this class's assembly for types exposing an interface named like IDesignCode and
    ''' carrying HitDesignCodeAttribute with Indicate set. Each one is created through its
    ''' parameterless constructor.
    ''' </summary>
    Sub New()
        Dim f As Type
        Dim t As Object()
        For Each f In GetType(HITDesignCode).Assembly.GetTypes
            If f.GetInterface(GetType(IDesignCode).Name) Is Nothing = False Then
                'Try to find all IDesignCodes and create instance
                t = f.GetCustomAttributes(GetType(HitDesignCodeAttribute), False)
                If t.Length > 0 Then
                    'Aha: Find one IDesignCode
                    Dim obj = CType(t(0), HitDesignCodeAttribute)
                    If obj.Indicate Then
                        Dim item As IDesignCodeEnabled = Activator.CreateInstance(f)
                        If Me.mAvailableCodes.Count = 0 Then
                            Me.mAvailableCodes.Add(item)
                        Else
                            ''可用的Code 按照HitDesigncodeAttribute 的Range排序
                            For i As Integer = 0 To Me.mAvailableCodes.Count - 1
                                t = Me.mAvailableCodes(i).GetType.GetCustomAttributes(False)
                                Dim obja As HitDesignCodeAttribute = Nothing
                                ''"因为这表又名HIT表，不能放在第一位"
                                For j As Integer = 0 To t.Length - 1
                                    If TypeOf t(j) Is HitDesignCodeAttribute Then
                                        obja = CType(t(j), HitDesignCodeAttribute)
                                        Exit For
                                    End If
                                Next
                                ' Inserts before the first code whose Range is greater or equal,
                                ' so a newcomer goes ahead of equal ranges. Example: with ranges
                                ' [1, 3], a new 2 is inserted at index 1, giving [1, 2, 3]; a new
                                ' 5 finds no slot.
                                If obj.Range <= obja.Range Then
                                    Me.mAvailableCodes.Insert(i, item)
                                    Exit For
                                End If
                            Next
                            '未知原因三次重载函数IndexOf有问题，暂用Contains代替
                            If Me.mAvailableCodes.Contains(item) = False Then
                                Me.mAvailableCodes.Add(item)
                            End If
                        End If
                        ' Enabled is applied after placement. A type tagged through the
                        ' two-argument attribute constructor stays enabled.
                        item.Enabled = obj.Enabled
                    End If
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Handlers run before the new ID is written. OnContainerLoadFinished reads the stored value
    ''' back on a later load.
    ''' </summary>
    Protected Sub OnDesignCodeChanged()
        RaiseEvent DesignCodeChanged(Me, EventArgs.Empty)
        Trace.WriteLine("DesignCodeChanged", "DesignCode")
        Setting.SetValue("Calculation", "DesignCode", Me.Code.ID)
    End Sub

    ''' <summary>
    ''' Services are resolved first so that the Code setter, reached through SetCodeAsString, can
    ''' apply units. An empty stored ID leaves Code Nothing. A stored ID not in the list selects the
    ''' first code.
    ''' </summary>
    Public Sub OnContainerLoadFinished(container As IServiceProvider) Implements IDelayLoadService.OnContainerLoadFinished
        m_optionService = container.GetService(Of IOptionsService)()
        m_measurementService = container.GetService(Of IMeasureUnitService)()
        Dim str = setting.GetValue(Of String)("Calculation", "DesignCode", String.Empty)
        If str.Length > 0 Then
            SetCodeAsString(str)
        End If
    End Sub
End Class
''' <summary>
''' Every CreateService call builds a new HITDesignCode, which scans the assembly again.
''' </summary>
Public Class HITDesignCodeFactory
    Implements IServiceFactory

    Public Function CreateService() As IService Implements IServiceFactory.CreateService
        Return New HITDesignCode()
    End Function
End Class

''' <summary>
''' Read by the HITDesignCode constructor. Indicate decides whether a type is listed, Range (a Byte,
''' lower first) orders the list, and Enabled becomes the code's Enabled flag.
''' </summary>
Public Class HitDesignCodeAttribute
    Inherits Attribute
    Private mIndicate As Boolean

    Private mRange As Byte

    Private m_Enabled As Boolean
    Public ReadOnly Property Enabled As Boolean
        Get
            Return m_Enabled
        End Get
    End Property

    Public ReadOnly Property Indicate As Boolean
        Get
            Return mIndicate
        End Get
    End Property

    Public ReadOnly Property Range As Byte
        Get
            Return Me.mRange
        End Get
    End Property


    ''' <summary>
    ''' This form leaves Enabled True; the three-argument form chains here and then overrides it.
    ''' </summary>
    Public Sub New(ByVal indicate As Boolean, ByVal range As Byte)
        MyBase.New()
        Me.mIndicate = indicate
        Me.mRange = range
        m_Enabled = True
    End Sub
    Public Sub New(ByVal indicate As Boolean, ByVal range As Byte, enabled As Boolean)
        Me.New(indicate, range)
        m_Enabled = enabled
    End Sub

End Class
