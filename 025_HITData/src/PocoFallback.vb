' Finds Hit2Resistance rows that can carry the requested moments and shear forces, reading either
' the main Poco repository or its fallback repository. Candidate concrete names come from a stored
' query. Rows are fetched once with the load and concrete filters cleared. The concretes are then
' tried in the order the query returned them, and each one's rows are filtered in memory by a
' predicate chosen from the main type. The first concrete with any match wins and its rows come
' back sorted, while every load check divides the demand by a utilization factor.
Imports System.Data.Common
Imports JetOleDb
Imports FentaVan.Extensions
Imports HIT.Data.Conversation
Imports HIT.Data.Conversation.Repository
Imports HIT.Data.Elements.Poco

''' <summary>Repräsentiert eine Implementierung der Final Rule als Fallback in Angelegenheiten der PocoDB.</summary>
Public NotInheritable Class PocoFallback

	Private ReadOnly m_context As PocoContext
	''' <summary>
	''' The utilization factor lets a demand exceed the stored resistance slightly: a demand of
	''' 103.01 divided by 1.0301 gives 100, so a row with resistance 100 still passes.
	''' </summary>
	Private m_MaximumUtilization As Double = 1.0301

	''' <summary>Initialisiert den der PocoFallback mittels eines PocoContext.</summary>
	''' <param name="context">Der Konteks der zur initialisierung eingesetzt werden soll.</param>
	Public Sub New(context As PocoContext)
		Me.m_context = context.ThrowIfNull(NameOf(context))
	End Sub

	''' <summary>Initialisiert den der PocoFallback mittels einer PocoConnection.</summary>
	''' <param name="connection">Die PocoConnection mit der die Verbindung initialisiert werden soll.</param>
	Public Sub New(connection As DbConnection)
		Me.m_context = New PocoContext(connection)
	End Sub

	''' <summary>Gibt an oder bestimmt, ob die Elemente über das Fallback-Repository ermittelt werden.</summary>
	Public Property EnableFallback As Boolean

	''' <summary>Gibt die verfügbaren Elemente zurück, die den Anforderungen entsprechen.</summary>
	''' <param name="predicateBuilder">Die Anforderungen an die Elemente.</param>
	Public Function GetElements(predicateBuilder As PocoPredicateBuilder) As IEnumerable(Of Hit2Resistance)
		' Only this overload reads the EnableFallback property; the overload below takes the
		' choice as an argument instead.
		If Not Me.EnableFallback Then
			Return Me.GetElements(Me.m_context.GetPocoRepository(Of Hit2Resistance), predicateBuilder)
		Else
			Return Me.GetElements(Me.m_context.GetPocoRepository(Of Hit2Resistance).GetFallbackRepository(), predicateBuilder)
		End If
	End Function

	Public Function GetElements(predicateBuilder As PocoPredicateBuilder, enableFallback As Boolean) As IEnumerable(Of Hit2Resistance)

		If Not enableFallback Then
			Return Me.GetElements(Me.m_context.GetPocoRepository(Of Hit2Resistance), predicateBuilder)
		Else
			Return Me.GetElements(Me.m_context.GetPocoRepository(Of Hit2Resistance).GetFallbackRepository(), predicateBuilder)
		End If
	End Function
	Private Function GetElements(repository As AbstractPocoRepository(Of Hit2Resistance), predicateBuilder As PocoPredicateBuilder) As IEnumerable(Of Hit2Resistance)
		repository.ThrowIfNull(NameOf(repository))
		Dim concrete As List(Of String) = Me.GetConcretes(predicateBuilder.Concrete)
		If (concrete.DefaultIfEmpty() Is Nothing) Then Throw New ArgumentException("Schlechter Beton", NameOf(concrete))

		' The clone keeps the caller's builder intact. Loads and concrete are cleared so the
		' repository select returns rows regardless of load and concrete, and those two checks are
		' done in memory per concrete below.
		Dim cloned_predicateBuilder = predicateBuilder.Clone()
		cloned_predicateBuilder.M1 = Nothing
		cloned_predicateBuilder.M2 = Nothing
		cloned_predicateBuilder.V1 = Nothing
		cloned_predicateBuilder.V2 = Nothing
		cloned_predicateBuilder.Concrete = Nothing
		Dim resistance As List(Of Hit2Resistance) = repository.Select(cloned_predicateBuilder).EmptyIfNull.ToList()
		Dim predicate As Func(Of Hit2Resistance, Boolean) = Nothing
		' For the listed main types, M1, M2, V1 and V2 must all have values, because .Value on an
		' empty Nullable throws InvalidOperationException when the predicate runs. Each demand
		' pair is reduced to its lower and upper bound first, so M1 = 80 and M2 = -50 give minM =
		' -50 and maxM = 80.
		Select Case predicateBuilder.MainType.ToLower()
			Case "md", "zdx", "zvx", "ddl", "dvl"
				predicate = Function(element) Me.PredicateMinMax(element, Math.Min(predicateBuilder.M1.Value, predicateBuilder.M2.Value), Math.Max(predicateBuilder.M1.Value, predicateBuilder.M2.Value), Math.Min(predicateBuilder.V1.Value, predicateBuilder.V2.Value), Math.Max(predicateBuilder.V1.Value, predicateBuilder.V2.Value))
			Case "mvx", "mvxl"
				predicate = Function(element) Me.PredicateMVX(element, Math.Min(predicateBuilder.M1.Value, predicateBuilder.M2.Value), Math.Max(predicateBuilder.M1.Value, predicateBuilder.M2.Value), Math.Min(predicateBuilder.V1.Value, predicateBuilder.V2.Value), Math.Max(predicateBuilder.V1.Value, predicateBuilder.V2.Value))
			Case Else
				predicate = Function(element) Me.PredicateGreater(element, predicateBuilder)
		End Select
		' Only the first concrete with at least one matching row is returned. If no concrete
		' matches, the result is Nothing rather than an empty sequence.
		For Each item In concrete
			Dim value As List(Of Hit2Resistance) = resistance.Where(Function(element) String.Equals(element.Concrete, item, StringComparison.InvariantCultureIgnoreCase) AndAlso predicate(element)).ToList()
			If value.Count > 0 Then Return Me.Sort(value)
		Next
		Return Nothing
	End Function

	''' <summary>
	''' Worked case: demand M from -50 to 80 scales to about -48.54 and 77.66. A stored pair (60,
	''' -49) passes the lower check because -49 ≤ -48.54, but it fails the upper check because 60
	''' &lt; 77.66.
	''' </summary>
	Private Function PredicateMinMax(resistance As Hit2Resistance, minM As Double, maxM As Double, minV As Double, maxV As Double) As Boolean
		resistance.ThrowIfNull(NameOf(resistance))
		' The smaller resistance of each pair must not exceed the scaled minimum, and the larger
		' must reach the scaled maximum, each within a tolerance of 0.0001. The stored order of a
		' pair does not matter (ZDX keeps V1 = VRd, V2 = -VRd).
		Return Math.Min(resistance.M1, resistance.M2).IsLowerOrEqual(minM / m_MaximumUtilization, 0.0001) AndAlso
			   Math.Max(resistance.M1, resistance.M2).IsGreaterOrEqual(maxM / m_MaximumUtilization, 0.0001) AndAlso
			   Math.Min(resistance.V1, resistance.V2).IsLowerOrEqual(minV / m_MaximumUtilization, 0.0001) AndAlso
			   Math.Max(resistance.V1, resistance.V2).IsGreaterOrEqual(maxV / m_MaximumUtilization, 0.0001)
	End Function

	''' <summary>
	''' Missing demands count as 0. Each stored component is compared signed against its own scaled
	''' demand, so a negative demand is met by any resistance at or above it.
	''' </summary>
	Private Function PredicateGreater(resistance As Hit2Resistance, predicateBuilder As PocoPredicateBuilder) As Boolean
		resistance.ThrowIfNull(NameOf(resistance))
		predicateBuilder.ThrowIfNull(NameOf(predicateBuilder))
		Dim M1 As Double = 0
		Dim M2 As Double = 0
		Dim V1 As Double = 0
		Dim V2 As Double = 0
		If predicateBuilder.M1.HasValue Then M1 = predicateBuilder.M1.Value
		If predicateBuilder.M2.HasValue Then M2 = predicateBuilder.M2.Value
		If predicateBuilder.V1.HasValue Then V1 = predicateBuilder.V1.Value
		If predicateBuilder.V2.HasValue Then V2 = predicateBuilder.V2.Value

		Return resistance.M1.IsGreaterOrEqual(M1 / m_MaximumUtilization, 0.0001) AndAlso
			resistance.M2.IsGreaterOrEqual(M2 / m_MaximumUtilization, 0.0001) AndAlso
			resistance.V1.IsGreaterOrEqual(V1 / m_MaximumUtilization, 0.0001) AndAlso
			resistance.V2.IsGreaterOrEqual(V2 / m_MaximumUtilization, 0.0001)
	End Function

	''' <summary>
	''' Runs the stored query qryConcretesLower with the given concrete as its parameter and
	''' collects the Concrete column of each row. Any exception is only written to standard error,
	''' so the caller then gets an empty or partial list. The connection is opened if needed and
	''' closed in Finally only when the repository's AutoClose is set.
	''' </summary>
	Public Function GetConcretes(concrete As String) As List(Of String)
		Dim connection = Me.m_context.GetPocoRepository(Of Hit2Resistance)().Connection
		Dim result As New List(Of String)
		Try
			Using command = connection.CreateCommand()
				command.CommandText = "qryConcretesLower"
				command.CommandType = CommandType.StoredProcedure
				command.Parameters.Add(New OleDbParameter("@Concrete", concrete))
				connection.OpenIfNot()
				Using reader = command.ExecuteReader(), data As DataTable = reader.ToDataTable
					For Each r As DataRow In data.Rows
						result.Add(r.Field(Of String)("Concrete"))
					Next
				End Using
			End Using
		Catch ex As Exception
			Console.Error.WriteLine(ex.Message)
		Finally
			If Me.m_context.GetPocoRepository(Of Hit2Resistance)().AutoClose Then connection.CloseIfOpen()
		End Try
		Return result
	End Function

	''' <summary>
	''' Compares magnitudes only: the larger absolute stored value against the larger absolute
	''' demand. For example, reqM = 103 and testM = 100 gives 1.03 ≤ 1.0301, which passes. A zero
	''' resistance with a nonzero demand gives Infinity, and 0/0 gives NaN; both fail the test.
	''' </summary>
	Private Function PredicateMVX(resistance As Hit2Resistance, minM As Double, maxM As Double, minV As Double, maxV As Double) As Boolean

		resistance.ThrowIfNull(NameOf(resistance))
		Dim testM As Double = Math.Max(Math.Abs(resistance.M1), Math.Abs(resistance.M2))
		Dim reqM As Double = Math.Max(Math.Abs(minM), Math.Abs(maxM))
		Dim testV As Double = Math.Max(Math.Abs(resistance.V1), Math.Abs(resistance.V2))
		Dim reqV As Double = Math.Max(Math.Abs(minV), Math.Abs(maxV))

		If (reqM / testM <= Me.m_MaximumUtilization AndAlso reqV / testV <= Me.m_MaximumUtilization) Then Return True
		Return False
	End Function

	''' <summary>
	''' Ties are broken first by the sum of CSB, TB and SB and then by each of them alone, next by
	''' QsD + ZsD and then by each alone, and finally by height. Within GetElements all rows share
	''' one concrete, so the first key has no effect there.
	''' </summary>
	Private Function Sort(resistances As IEnumerable(Of Hit2Resistance)) As IOrderedEnumerable(Of Hit2Resistance)
		Return resistances.OrderBy(Function(r) r.Concrete).
						   ThenBy(Function(r) r.Height.Diameter.Properties.MainType).
						   ThenBy(Function(r) r.Height.Diameter.Properties.CSB + r.Height.Diameter.Properties.TB + r.Height.Diameter.Properties.SB).
						   ThenBy(Function(r) r.Height.Diameter.Properties.CSB).
						   ThenBy(Function(r) r.Height.Diameter.Properties.TB).
						   ThenBy(Function(r) r.Height.Diameter.Properties.SB).
						   ThenBy(Function(r) r.Height.Diameter.QsD + r.Height.Diameter.ZsD).
						   ThenBy(Function(r) r.Height.Diameter.QsD).
						   ThenBy(Function(r) r.Height.Diameter.ZsD).
						   ThenBy(Function(r) r.Height.Height)
	End Function

End Class
