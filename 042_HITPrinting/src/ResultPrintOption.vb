' Holds the options chosen for printing calculation results, with defaults that print input,
' results, building physics and all buildings, and no fax optimisation. The class also copies the
' inherited settings it uses, such as colour mode, side notation and address. Clone builds an
' independent options object with the same values. AdjustValues takes values only from another
' object of exactly this type, and then also stores the address in the settings store.
' PrintSideNotation holds side numbering settings: an empty prefix and suffix, a start number of
' 1, and enabled by default.
Imports System.ComponentModel
Imports FentaVan.Extensions
Imports SellaVia
Imports SellaVia.Measurement

Imports HIT.Contract

Public Class ResultPrintOption
	Inherits AbstractPrintOptions
	Implements IResultPrintOption

#Region "Fields"
	Private _Input As Boolean = True
	Private _CalculationResults As Boolean = True
	''' <summary>
	''' New options print the graphics of all buildings unless told otherwise.
	''' </summary>
	Private _Graphic As GraficParts = GraficParts.AllBuildings
	Private _BuildingPhysics As Boolean = True
	Private _OptimizedForFax As Boolean = False

	Private _ColorBlackWhite As Boolean = False
#End Region

	''' <summary>
	''' Langes Drucken
	''' </summary>
	<DisplayNameAttribute("Langes drucken")>
	<CategoryAttribute("Klassisch")>
	Public Property LongPrinting As Boolean Implements IResultPrintOption.LongPrinting

	''' <summary>
	''' Eingabe drucken?
	''' </summary>
	<DisplayNameAttribute("Eingabe drucken?")>
	<CategoryAttribute("Klassisch")>
	Public Property Input As Boolean Implements IResultPrintOption.Input
		Get
			Return _Input
		End Get
		Set(value As Boolean)
			_Input = value
		End Set
	End Property

	''' <summary>
	''' Berechnungsergebnisse
	''' </summary>
	<DisplayNameAttribute("Berechnungsergebnisse drucken?")>
	<CategoryAttribute("Klassisch")>
	Public Property CalculationResults As Boolean Implements IResultPrintOption.CalculationResults
		Get
			Return _CalculationResults
		End Get
		Set(value As Boolean)
			_CalculationResults = value
		End Set
	End Property

	''' <summary>
	''' Langes Druck Calculation Results
	''' </summary>
	<DisplayNameAttribute("Berechnungsergebnisse: Langes drucken?")>
	<CategoryAttribute("Klassisch")>
	Public Property LongCalculationResults As Boolean

	''' <summary>
	''' Grafik drucken
	''' </summary>
	<DisplayNameAttribute("Grafik drucken?")>
	<CategoryAttribute("Klassisch")>
	Public Property Graphic As GraficParts Implements IResultPrintOption.Graphic
		Get
			Return _Graphic
		End Get
		Set(value As GraficParts)
			_Graphic = value
		End Set
	End Property

	''' <summary>
	''' Bauphysik drucken
	''' </summary>
	<DisplayNameAttribute("Schall- und Brandschutz drucken?")>
	<CategoryAttribute("Klassisch")>
	Public Property BuildingPhysics As Boolean Implements IResultPrintOption.BuildingPhysics
		Get
			Return _BuildingPhysics
		End Get
		Set(value As Boolean)
			_BuildingPhysics = value
		End Set
	End Property

	''' <summary>
	''' The list assigned here must match the one in the private AdjustValues; a property added to
	''' one and not the other is lost either when cloning or when adjusting values.
	''' </summary>
	Public Overrides Function Clone() As Object
		Return New ResultPrintOption With
			{
				.BuildingPhysics = BuildingPhysics,
				.CalculationResults = CalculationResults,
				.LongCalculationResults = LongCalculationResults,
				.ColorBlackWhite = ColorBlackWhite,
				.Graphic = Graphic,
				.Input = Input,
				.LongPrinting = LongPrinting,
				.OptimizedForFax = OptimizedForFax,
				.PrintSideNotation = PrintSideNotation,
				.Address = Address
			}
	End Function

	Public Sub AdjustValues(values As IResultPrintOption) Implements IResultPrintOption.AdjustValues
		values.ThrowIfNull(NameOf(values))

		' The check uses the exact type, so even a subclass of ResultPrintOption is rejected with
		' NotImplementedException.
		If (values.GetType() Is GetType(ResultPrintOption)) Then
			AdjustValues(DirectCast(values, ResultPrintOption))
		Else
			Throw New NotImplementedException
		End If

	End Sub

	Private Sub AdjustValues(values As ResultPrintOption)
		BuildingPhysics = values.BuildingPhysics
		CalculationResults = values.CalculationResults
		LongCalculationResults = values.LongCalculationResults
		ColorBlackWhite = values.ColorBlackWhite
		Graphic = values.Graphic
		Input = values.Input
		LongPrinting = values.LongPrinting
		OptimizedForFax = values.OptimizedForFax
		PrintSideNotation = values.PrintSideNotation
		Address = values.Address

		' Runs after all copies, so the address saved under the "Culture" section with key
		' "Address" is the one just taken from values.
		Setting.SetValue("Culture", "Address", Address)
	End Sub
End Class

Friend Class PrintSideNotation
	Implements IPrintSideNotation

	Private _SidePreFix As String = String.Empty
	''' <summary>
	''' Side numbering starts at 1 unless a caller sets another start number.
	''' </summary>
	Private _SideStartNumber As Integer = 1
	Private _SideSuffix As String = String.Empty
	''' <summary>
	''' Side notation is on by default; a caller has to turn it off explicitly.
	''' </summary>
	Private _Enabled As Boolean = True

	Public Property SidePreFix As String Implements IPrintSideNotation.SidePreFix
		Get
			Return _SidePreFix
		End Get
		Set(value As String)
			_SidePreFix = value
		End Set
	End Property


	Public Property SideStartNumber As Integer Implements IPrintSideNotation.SideStartNumber
		Get
			Return _SideStartNumber
		End Get
		Set(value As Integer)
			_SideStartNumber = value
		End Set
	End Property

	Public Property SideSuffix As String Implements IPrintSideNotation.SideSuffix
		Get
			Return _SideSuffix
		End Get
		Set(value As String)
			_SideSuffix = value
		End Set
	End Property


	Public Property Enabled As Boolean Implements IPrintSideNotation.Enabled
		Get
			Return _Enabled
		End Get
		Set(value As Boolean)
			_Enabled = value
		End Set
	End Property
End Class
