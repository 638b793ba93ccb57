Imports SellaVia.Measurement

Namespace Data

    ''' <summary>The units the program works with.</summary>
    Public NotInheritable Class UnitElement
        Private Sub New()
        End Sub

        ''' <summary>
        ''' Builds the unit table of every quantity of SellaVia.Measurement (the units each quantity
        ''' declares), so that later look-ups by symbol find them ready.
        ''' </summary>
        Public Shared Sub AddDefaultUnits()
            For Each quantity In GetType(MeasurementUnit).Assembly.GetTypes().Where(Function(t) t.IsClass AndAlso Not t.IsAbstract AndAlso Not t.ContainsGenericParameters AndAlso t.Namespace = GetType(MeasurementUnit).Namespace AndAlso GetType(MeasurementBase).IsAssignableFrom(t))
                GetType(MeasurementUnit(Of )).MakeGenericType(quantity).GetMethod("GetUnits").Invoke(Nothing, Nothing)
            Next
        End Sub
    End Class

End Namespace
