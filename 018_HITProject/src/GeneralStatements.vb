' Holds the project-wide design settings and reports changes through PropertyChanged. The settings
' cover the design code, the concretes for part and slab, fire protection, slab and cutting type,
' usable elements, infill and bearing options, the utilization limit and the sorting. Most setters
' raise the event only when the value really changes, and they prefix the name with the class
' name; events from the owned UsableElements are forwarded unchanged. GetXMLValues writes
' everything as one Parameter element. SetXMLValues reads it back from the containing node, then
' swaps a missing or disabled design code for a newer one from the design code service. The
' utilization limit starts from the application's Options setting.
Imports System.ComponentModel
Imports System.Xml
Imports SellaVia
Imports SellaVia.Data
Imports SellaVia.Common
Imports System.ComponentModel.TypeConverter
Imports System.Globalization
Imports HIT.Contract
Imports HIT.Services

<Serializable()>
<TypeConverterAttribute(GetType(System.ComponentModel.ExpandableObjectConverter))>
Public Class GeneralStatements
	Implements HIT.Contract.IGeneralStatements
	Implements IDataXMLValues
	Implements IModel

	Private Const _DefaultElementSorting As HIT.Project.ElementSorting = ElementSorting.PriceAndBuildingPhysics
	Private _DesignCode As String = String.Empty
	Private _Concrete As Concrete = Nothing
	Private _ConcreteSlab As Concrete = Nothing
	Private _FireProtection As FireProtectionType = FireProtectionType.None
	Private _SlabType As SlabType = SlabType.CastInSituSlab
	Private _CuttingType As CuttingType = CuttingType.II_MeterElements_Module
	Private _ElementSorting As ElementSorting = ElementSorting.PriceAndBuildingPhysics
	Private _UsableElements As New UsableElements()

    Private m_insultingWidth As  EInsulatingWidth = EInsulatingWidth.HP
	Private m_arrangeInfillsBetweenBearings As Boolean = False
	Private m_useEdgeInfills As Boolean = False
	Private m_With2ndBearingway As Boolean = True
	Private m_statisfy1_3Vrd As Boolean = True
	Private m_maximumUtilization As Double = 1.0

	Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

	Sub New()
		' Forwarding UsableElements events lets listeners of this object see changes inside the
		' owned collection without subscribing to it separately.
		AddHandler _UsableElements.PropertyChanged, AddressOf OnPropertyChanged

		' The thread culture is switched to invariant only while the stored setting is read, so
		' the number is read under a fixed decimal separator; the caller's culture is restored
		' right after.
		With System.Threading.Thread.CurrentThread
			Dim c = .CurrentCulture
			.CurrentCulture = CultureInfo.InvariantCulture
			Me.m_maximumUtilization = SellaVia.Setting.GetValue(Of Double)("Options", "MaximumUtilization", 1.0)
			.CurrentCulture = c
		End With

	End Sub

	Private ReadOnly Property idesignCodeID As String Implements HIT.Contract.IGeneralStatements.DesignCode
			Get
				Return Me._DesignCode
			End Get
	End Property
	Public ReadOnly Property UsableElements As UsableElements
			Get
				Return _UsableElements
			End Get
	End Property
	Public Property DesignCode As String
			Get
				Return Me._DesignCode
			End Get
			Set(ByVal value As String)
				' BeforeDesignCodeChanging is raised while the old code is still stored, so
				' listeners can read the outgoing value; DesignCode follows after the assignment,
				' and setting the same code raises neither.
				If Me._DesignCode <> value Then
					Me.OnPropertyChanged("BeforeDesignCodeChanging")
					Me._DesignCode = value
					Me.OnPropertyChanged("DesignCode")
				End If
			End Set
	End Property
	Public Property Concrete As Concrete
			Get
				Return Me._Concrete
			End Get
			Set(ByVal value As Concrete)
				' While nothing is stored, any value, even Nothing, is taken and announced.
				' Otherwise ValueEquals decides, and since it returns False for Nothing, clearing
				' a set concrete also notifies. A grade with the same name and a modulus differing
				' by 0.0005 raises nothing.
				If Me._Concrete Is Nothing Then
					Me._Concrete = value
					Me.OnPropertyChanged("Concrete")
				ElseIf Me._Concrete.ValueEquals(value) = False Then
					Me._Concrete = value
					Me.OnPropertyChanged("Concrete")
				End If
			End Set
	End Property
	Public Property ConcreteSlab As Concrete
			Get
				Return Me._ConcreteSlab
			End Get
			Set(ByVal value As Concrete)
				' Same rule as Concrete: the first assignment always notifies, later ones only
				' when ValueEquals reports a different grade.
				If Me._ConcreteSlab Is Nothing Then
					Me._ConcreteSlab = value
					Me.OnPropertyChanged("ConcreteSlab")
				ElseIf Me._ConcreteSlab.ValueEquals(value) = False Then
					Me._ConcreteSlab = value
					Me.OnPropertyChanged("ConcreteSlab")
				End If
			End Set
	End Property
	Public Property FireProtection As FireProtectionType
			Get
				Return Me._FireProtection
			End Get
			Set(ByVal value As FireProtectionType)
				If Me._FireProtection <> value Then
					Me._FireProtection = value
					Me.OnPropertyChanged("FireProtection")
				End If
			End Set
	End Property
	Public Property SlabType As SlabType
			Get
				Return _SlabType
			End Get
			Set(ByVal value As SlabType)
				If Me._SlabType <> value Then
					Me._SlabType = value
					Me.OnPropertyChanged("SlabeType")
				End If
			End Set
	End Property
	Public Property CuttingType As CuttingType
			Get
				Return Me._CuttingType
			End Get
			Set(ByVal value As CuttingType)
				If Me._CuttingType <> value Then
					Me._CuttingType = value
					Me.OnPropertyChanged("CuttingType")
				End If
			End Set
	End Property
	Public Property ElementSorting As Project.ElementSorting
			Get
				Return Me._ElementSorting
			End Get
			Set(ByVal value As Project.ElementSorting)
				If Me._ElementSorting <> value Then
					Me._ElementSorting = value
					Me.OnPropertyChanged("ElementSorting")
				End If
			End Set
	End Property
    Public Property InsulatingWidth As EInsulatingWidth
			Get
				Return m_insultingWidth
			End Get
			Set(value As EInsulatingWidth)
				If Me.m_insultingWidth <> value Then
					Me.m_insultingWidth = value
					Me.OnPropertyChanged("InsulatingWidth")
				End If
			End Set
	End Property

	Public Property ArrangeInfillsBetweenBearings As Boolean
			Get
				Return Me.m_arrangeInfillsBetweenBearings
			End Get
			Set(ByVal value As Boolean)
				If value <> Me.m_arrangeInfillsBetweenBearings Then
					Me.m_arrangeInfillsBetweenBearings = value
					Me.OnPropertyChanged("ArrangeInfillsBetweenBearings")
				End If
			End Set
	End Property
	Public Property UseEdgeInfills As Boolean
			Get
				Return Me.m_useEdgeInfills
			End Get
			Set(ByVal value As Boolean)
				If value <> Me.m_useEdgeInfills Then
					Me.m_useEdgeInfills = value
					Me.OnPropertyChanged("UseEdgeInfills")
				End If
			End Set
	End Property
	Public Property With2ndBearingway As Boolean
			Get
				Return Me.m_With2ndBearingway
			End Get
			Set(ByVal value As Boolean)
				If Me.m_With2ndBearingway <> value Then
					Me.m_With2ndBearingway = value
					Me.OnPropertyChanged("With2ndBearingway")
				End If
			End Set
	End Property
	Public Property Statisfy1_3Vrd As Boolean
			Get
				Return Me.m_statisfy1_3Vrd
			End Get
			Set(ByVal value As Boolean)
				If Not [Object].Equals(Me.m_statisfy1_3Vrd, value) Then
					Me.m_statisfy1_3Vrd = value
					Me.OnPropertyChanged("Statisfy1_3Vrd")
				End If
			End Set
	End Property

	Public Property MaximumUtilization As Double
		Get
			Return Me.m_maximumUtilization
		End Get
		Set(value As Double)
			' Object.Equals is used instead of <>, so assigning NaN while NaN is stored counts as
			' no change and raises nothing, whereas <> would report every NaN as different.
			If Not [Object].Equals(Me.m_maximumUtilization, value) Then
				Me.m_maximumUtilization = value
				Me.OnPropertyChanged("MaximumUtilization")
			End If
		End Set
	End Property

	Public Function GetXMLValues() As String Implements IDataXMLValues.GetXMLValues
			' The Concrete and ConcreteSlab elements are written by hand with a value and an
			' EModul attribute, which SetXMLValues reads back into new Concrete instances. Both
			' concretes must be set before this runs, since their members are read directly.
			Dim builder As String = String.Empty
			builder &= "<Parameter>"
			builder &= XML.ValueString("DesignCode", Me._DesignCode)
			builder &= String.Format("<Concrete value=""{0}"" EModul=""{1}""/>", Me._Concrete.Name, Me._Concrete.EModul.ToString())
			builder &= String.Format("<ConcreteSlab value=""{0}"" EModul=""{1}""/>", Me._ConcreteSlab.Name, Me._ConcreteSlab.EModul.ToString())
			builder &= XML.ValueString("FireProtection", Me._FireProtection.ToString())
			builder &= XML.ValueString("SlabType", Me._SlabType.ToString())
			builder &= XML.ValueString("CuttingType", Me._CuttingType.ToString())
			' UsableElements writes its own elements inside the same Parameter element and reads
			' them from it again in SetXMLValues.
			builder &= Me._UsableElements.GetXMLValues
			builder &= XML.ValueString("InsulatingWidth", Me.InsulatingWidth.ToString())
			builder &= XML.ValueString("ArrangeInfillsBetweenBearings", Me.ArrangeInfillsBetweenBearings.ToString())
			builder &= XML.ValueString("UseEdgeInfills", Me.UseEdgeInfills.ToString())
			builder &= XML.ValueString("With2ndBearingway", Me.With2ndBearingway.ToString())
			builder &= XML.ValueString("Statisfy1_3Vrd", Me.Statisfy1_3Vrd.ToString())
			' The format keeps two to four decimals: 1 becomes 1.00, 0.95 stays 0.95 and 1.23456
			' is rounded to 1.2346.
			builder &= XML.ValueString("MaximumUtilization", Me.MaximumUtilization.ToString("0.00##"))
			builder &= XML.ValueString("ElementSorting", Me.ElementSorting.ToString())
			builder &= "</Parameter>"
			Return builder
	End Function

	Public Sub SetXMLValues(ByVal xmlNode As XmlNode) Implements IDataXMLValues.SetXMLValues
			' The argument is the parent of the Parameter element that GetXMLValues writes.
			' Children are looked up by name, so their order in the file does not matter.
			If xmlNode Is Nothing Then Exit Sub
			Dim xmlParam As XmlNode = xmlNode.SelectSingleNode("Parameter")
			' Fields assigned directly here are restored without PropertyChanged. The Boolean
			' options and MaximumUtilization below go through their properties and raise it when
			' the loaded value differs.
			Me._DesignCode = xmlParam.SelectSingleNode("DesignCode").GetAttributes(Of String)("value", "DIN 1045-1 HIT2")
			Me._Concrete = New Concrete(xmlParam.SelectSingleNode("Concrete").GetAttributes(Of String)("value", ""),
																	xmlParam.SelectSingleNode("Concrete").GetAttributes(Of Double)("EModul", 0.0))
			' The part concrete's name and modulus are passed as defaults for the slab concrete,
			' so Concrete has to be read first.
			Me._ConcreteSlab = New Concrete(xmlParam.SelectSingleNode("ConcreteSlab").GetAttributes(Of String)("value", Me._Concrete.Name),
																			xmlParam.SelectSingleNode("ConcreteSlab").GetAttributes(Of Double)("EModul", Me._Concrete.EModul))
			Me._FireProtection = xmlParam.ParseEnum(Of FireProtectionType)("FireProtection", "value", FireProtectionType.None)
			Me._SlabType = xmlParam.ParseEnum(Of SlabType)("SlabType", "value", SlabType.CastInSituSlab)
			Me._CuttingType = xmlParam.ParseEnum(Of CuttingType)("CuttingType", "value", CuttingType.I_MeterElements)
			Me._UsableElements.SetXMLValues(xmlParam)
            Me.m_insultingWidth = xmlParam.ParseEnum(Of EInsulatingWidth)("InsulatingWidth", "value", EInsulatingWidth.HP)
			Me.ArrangeInfillsBetweenBearings = xmlParam.SelectSingleNode("ArrangeInfillsBetweenBearings").GetAttributes(Of Boolean)("value", Me.ArrangeInfillsBetweenBearings)
			Me.UseEdgeInfills = xmlParam.SelectSingleNode("UseEdgeInfills").GetAttributes(Of Boolean)("value", Me.UseEdgeInfills)
			Me.With2ndBearingway = xmlParam.SelectSingleNode("With2ndBearingway").GetAttributes(Of Boolean)("value", True)
			Me.Statisfy1_3Vrd = xmlParam.SelectSingleNode("Statisfy1_3Vrd").GetAttributes(Of Boolean)("value", True)
			Me.MaximumUtilization = xmlParam.SelectSingleNode("MaximumUtilization").GetAttributes(Of Double)("value", 1.01)
			Me._ElementSorting = xmlParam.ParseEnum(Of ElementSorting)("ElementSorting", "value", ElementSorting.PriceAndBuildingPhysics)

			' The design code service is taken from the application's service registry and cast to
			' HITDesignCode. If the loaded code is unknown to it or disabled, the newer code ID it
			' supplies replaces it, again without a DesignCode event.
			Dim designCodeService As HITDesignCode = CType(CType(ApplicationServices.GetInstance(), IApplicationServices).GetService(GetType(IDesignCodeService)), HITDesignCode)
			Dim code As IDesignCodeEnabled = designCodeService.GetCode(Me._DesignCode)
			If code Is Nothing OrElse code.Enabled = False Then
				Me._DesignCode = designCodeService.GetNewerCodeID(Me._DesignCode)
			End If
	End Sub

	Public Sub FillComponentList(ByVal designCode As String, ByVal geometryCase As String)

			' Nothing changes while the shared HitPosition.IsSetXMLValues flag is set. Otherwise
			' design code SWE presets fire protection to F90 directly, without an event, and other
			' codes leave it as it is.
			If HIT.Project.HitPosition.IsSetXMLValues Then Exit Sub
			Select Case designCode
				Case "SWE"
					Me._FireProtection = FireProtectionType.F90
			End Select

	End Sub

	Protected Sub OnPropertyChanged(ByVal info As String)
		' Names are qualified with the runtime type, so a FireProtection change arrives as
		' GeneralStatements.FireProtection.
		RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(String.Format("{0}.{1}", Me.[GetType]().Name, info)))
	End Sub

	Protected Sub OnPropertyChanged(ByVal sender As Object, ByVal e As PropertyChangedEventArgs)
		' Forwards a UsableElements event with its original sender and name, so those names carry
		' no prefix from this class.
		RaiseEvent PropertyChanged(sender, e)
	End Sub


End Class
