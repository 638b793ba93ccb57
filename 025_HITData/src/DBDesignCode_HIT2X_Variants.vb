Imports FentaVan.Extensions
Imports HIT.Data.Contracts
Imports HIT.Data.Extensions
Imports JetOleDb
Imports System.Text.RegularExpressions

''' <summary>
''' This class and the other constructor-only classes in this file add nothing else, so they
''' validate and select exactly as DBDesignCode_HIT2X_DIN1045_1 does.
''' </summary>
Friend Class DBDesignCode_HIT2X_PL
	Inherits DBDesignCode_HIT2X_DIN1045_1

	Sub New(serviceProvider As IServiceProvider, connectionString As String)
		MyBase.New(serviceProvider, connectionString)
	End Sub

End Class

Friend Class DBDesignCode_HIT2X_CZ
	Inherits DBDesignCode_HIT2X_DIN1045_1

	Sub New(serviceProvider As IServiceProvider, connectionString As String)
		MyBase.New(serviceProvider, connectionString)
	End Sub

End Class

''' <summary>Repräsentiert die Datenbank zum Speichern der Bemessungswerte.</summary>
Friend Class DBDesignCode_HIT2X_ETA
	Inherits DBDesignCode_HIT2X_DIN1045_1

	Sub New(serviceProvider As IServiceProvider, connectionString As String)
		MyBase.New(serviceProvider, connectionString)
	End Sub

End Class

''' <summary>Repräsentiert die Datenbank zum Speichern der Bemessungswerte.</summary>
Friend Class DBDesignCode_HIT2X_NL
	Inherits DBDesignCode_HIT2X_DIN1045_1

	Sub New(serviceProvider As IServiceProvider, connectionString As String)
		MyBase.New(serviceProvider, connectionString)
	End Sub

End Class

''' <summary>Repräsentiert die Datenbank zum Speichern der Bemessungswerte.</summary>
Friend Class DBDesignCode_HIT2X_A
	Inherits DBDesignCode_HIT2X_DIN1045_1

	''' <summary>Überladen des Konstruktors zur Initialisierung des DBDesignCodes.</summary>
	''' <param name="connectionString">Gibt die Verbindungszeichenfolge zur Datenbank an (nur HDB Sprache).</param>
	Sub New(serviceProvider As IServiceProvider, connectionString As String)
		MyBase.New(serviceProvider, connectionString)
	End Sub

	''' <summary>Überprüft, ob die Elementbezeichnung einer gültigen Notation entspricht.</summary>
	''' <returns>True, wenn die Elementbezeichnung gültig ist.</returns>
	Public Overrides Function ElementNotationIsMatch(hitType As String) As Boolean

		' A notation that IsMatchHIT2 accepts returns True at once. The series-A patterns
		' below are tried only for every other notation.
		If Me.IsMatchHIT2(hitType) Then Return True
		' Elementbezeichnung als String aufbereiten (Großbuchstaben und Whitespaces beseitigen).
		hitType = hitType.ToUpper().Replace(" ", "")
		' The ^ here and the \z at the end of each pattern force the whole string to match, so
		' trailing text or a trailing newline fails.
		Dim regexText As String = "^HIT-"
		' Korrektheit des HIT-Typs überpüfen
		If hitType.IndexOf("BX") > -1 Or hitType.IndexOf("BF") > -1 Then
			If hitType.IndexOf("MOD") > -1 Then
				' Modular (BX-MOD 6 bis 20)
				regexText &= "AB(X|F)(±Q)?-MOD-(A|B|C|D)-\d{2}(-F90)?(-\dL)?\z"
			ElseIf hitType.IndexOf("ECK") > -1 Then
				' Randabstand (BX mit Zusatz ECK)
				regexText &= "AB(X|F)-ECK-\d{2}/\d(\d)?-\d{2}(-F90)?(-QE(E)?)?(-\dL)?\z"
			Else
				' Metrisch (BX M6 bis M30)
				' Durchmesser Bereich muss zwischen 5 und 30 sein werden 2 Stellen geprüft so muss (5|0?6|0?7|0?8|0?9|1[0-9]) genügen
				' Einbindetiefe Bereich muss zwischen 50 und 1000 sein werden 3 Stellen geprüft so muss (50|[6-9]\d|\d{3}) genügen
				' AB(X|F)(Q)-(5|0?6|0?7|0?8|0?9|1[0-9])/(50|[6-9]\d|\d{3})-23
				regexText &= "AB(X|F)(±Q)?-\d(\d)?/\d(\d)?-\d{2}(-F90)?(-QE(E)?)?(-\dL)?\z"
			End If
		ElseIf hitType.IndexOf("BD") > -1 Then
			' Drill (BD M8 bis M16)
			' Durchmesser Bereich muss zwischen 1/4 und 5/8 sein.
			' AB(B)D-\d/\d-23
			regexText &= "ABD-\d{2}/\d(\d)?-\d{2}(-F90)?(-QE(E)?)?(-\dL)?\z"
		ElseIf hitType.IndexOf("BQ") > -1 Then
			' Quick (BQ M6 bis M12)
			' Durchmesser Bereich muss zwischen 2 und 12mm sein werden 2 Stellen geprüft so muss (2|0?6|0?7|10|11|12) genügen
			' Einbindetiefe 60 oder 64 (60|6[04]|\d{2}) ist aber ungünstig da ein Bereich zwischen 20 und 125 angegeben werden muss.
			' AB(B)Q-1/4-23
			regexText &= "(±)?ABQ(Z)?-((\d{4})|(\d(\d)?/(\d|4K)))-\d{2}(-F90)?(-\dL)?\z"
		ElseIf hitType.IndexOf("FK") > -1 Then
			' Fast/Hilti Kwik (FK M8 bis M10)
			' Ein Durchmesser 6mm ist auch vermerkt.
			regexText &= "AFK-5-\d{2}(-F90)?\z"
		ElseIf hitType.IndexOf("VT") > -1 Then
			' Fast/Hilti Kwik (VT M6 bis M8)
			' Durchmessergröße und Einbindetiefe müssen 4 Stellig abgefragt werden werden. sprich (0406 bis 0830).
			regexText &= "(±)?AVT-(\d{4})-\d{2}(-F90)?(-\dL)?\z"
		Else
			' Unknown families are rejected without building a pattern.
			Return False
		End If

		' Überprüfen der Elementbezeichnung.
		Dim regex As Regex = New Regex(regexText)
		' Example: "hit-abx-10/8-20 -f90" is normalised to "HIT-ABX-10/8-20-F90" and matches
		' the metric pattern.
		Return regex.IsMatch(hitType)
	End Function

End Class

''' <summary>Repräsentiert die Datenbank zum Speichern der Bemessungswerte.</summary>
Friend Class DBDesignCode_HIT2X_SIA262
	Inherits DBDesignCode_HIT2X_DIN1045_1

	''' <summary>Überladen des Konstruktors zur Initialisierung des DBDesignCodes.</summary>
	''' <param name="connectionString">Gibt die Verbindungszeichenfolge zur Datenbank an (nur HDB Sprache).</param>
	Sub New(serviceProvider As IServiceProvider, connectionString As String)
		MyBase.New(serviceProvider, connectionString)
	End Sub

End Class

''' <summary>Repräsentiert die Datenbank zum Speichern der Bemessungswerte.</summary>
Friend Class DBDesignCode_HIT2X_BS
	Inherits DBDesignCode_HIT2X_DIN1045_1

	''' <summary>Überladen des Konstruktors zur Initialisierung des DBDesignCodes.</summary>
	''' <param name="connectionString">Gibt die Verbindungszeichenfolge zur Datenbank an (nur HDB Sprache).</param>
	Sub New(serviceProvider As IServiceProvider, connectionString As String)
		MyBase.New(serviceProvider, connectionString)
	End Sub

End Class

''' <summary>Repräsentiert die Datenbank zum Speichern der Bemessungswerte.</summary>
Friend Class DBDesignCode_HIT2X_BEL
	Inherits DBDesignCode_HIT2X_DIN1045_1

	''' <summary>Überladen des Konstruktors zur Initialisierung des DBDesignCodes.</summary>
	''' <param name="connectionString">Gibt die Verbindungszeichenfolge zur Datenbank an (nur HDB Sprache).</param>
	Sub New(serviceProvider As IServiceProvider, connectionString As String)
		MyBase.New(serviceProvider, connectionString)
	End Sub

	''' <summary>Überprüft, ob die Elementbezeichnung einer gültigen Notation entspricht.</summary>
	''' <returns>True, wenn die Elementbezeichnung gültig ist.</returns>
	Public Overrides Function ElementNotationIsMatch(hitType As String) As Boolean

		' This method has the same structure as DBDesignCode_HIT2X_A, but every pattern
		' expects the series letter B (BBX, BBD, BBQ, BFK, BVT). A-series notations therefore
		' pass only through IsMatchHIT2.
		If Me.IsMatchHIT2(hitType) Then Return True
		' Elementbezeichnung als String aufbereiten (Großbuchstaben und Whitespaces beseitigen).
		hitType = hitType.ToUpper().Replace(" ", "")
		Dim regexText As String = "^HIT-"
		' Korrektheit des HIT-Typs überpüfen
		If hitType.IndexOf("BX") > -1 Or hitType.IndexOf("BF") > -1 Then
			If hitType.IndexOf("MOD") > -1 Then
				' Modular (BX-MOD 6 bis 20)
				regexText &= "BB(X|F)(±Q)?-MOD-(A|B|C|D)-\d{2}(-F90)?(-\dL)?\z"
			ElseIf hitType.IndexOf("ECK") > -1 Then
				' Randabstand (BX mit Zusatz ECK)
				regexText &= "BB(X|F)-ECK-\d{2}/\d(\d)?-\d{2}(-F90)?(-QE(E)?)?(-\dL)?\z"
			Else
				' Metrisch (BX M6 bis M30)
				' Durchmesser Bereich muss zwischen 5 und 30 sein werden 2 Stellen geprüft so muss (5|0?6|0?7|0?8|0?9|1[0-9]) genügen
				' Einbindetiefe Bereich muss zwischen 50 und 1000 sein werden 3 Stellen geprüft so muss (50|[6-9]\d|\d{3}) genügen
				' AB(X|F)(Q)-(5|0?6|0?7|0?8|0?9|1[0-9])/(50|[6-9]\d|\d{3})-23
				regexText &= "BB(X|F)(±Q)?-\d(\d)?/\d(\d)?-\d{2}(-F90)?(-QE(E)?)?(-\dL)?\z"
			End If
		ElseIf hitType.IndexOf("BD") > -1 Then
			' Drill (BD M8 bis M16)
			' Durchmesser Bereich muss zwischen 1/4 und 5/8 sein.
			' AB(B)D-\d/\d-23
			regexText &= "BBD-\d{2}/\d(\d)?-\d{2}(-F90)?(-QE(E)?)?(-\dL)?\z"
		ElseIf hitType.IndexOf("BQ") > -1 Then
			' Quick (BQ M6 bis M12)
			' Durchmesser Bereich muss zwischen 2 und 12mm sein werden 2 Stellen geprüft so muss (2|0?6|0?7|10|11|12) genügen
			' Einbindetiefe 60 oder 64 (60|6[04]|\d{2}) ist aber ungünstig da ein Bereich zwischen 20 und 125 angegeben werden muss.
			' AB(B)Q-1/4-23
			regexText &= "(±)?BBQ(Z)?-((\d{4})|(\d(\d)?/(\d|4K)))-\d{2}(-F90)?(-\dL)?\z"
		ElseIf hitType.IndexOf("FK") > -1 Then
			' Fast/Hilti Kwik (FK M8 bis M10)
			' Ein Durchmesser 6mm ist auch vermerkt.
			regexText &= "BFK-5-\d{2}(-F90)?\z"
		ElseIf hitType.IndexOf("VT") > -1 Then
			' Fast/Hilti Kwik (VT M6 bis M8)
			' Durchmessergröße und Einbindetiefe müssen 4 Stellig abgefragt werden werden. sprich (0406 bis 0830).
			regexText &= "(±)?BVT-(\d{4})-\d{2}(-F90)?(-\dL)?\z"
		Else
			Return False
		End If

		' Überprüfen der Elementbezeichnung.
		Dim regex As Regex = New Regex(regexText)
		' Example: "HIT-BBQ-1/4-20" matches. The same notation with ABQ returns False here.
		Return regex.IsMatch(hitType)
	End Function

End Class

''' <summary>Repräsentiert die Datenbank zum Speichern der Bemessungswerte.</summary>
Friend Class DBDesignCode_HIT2X_SWE_EC2
	Inherits DBDesignCode_HIT2X_DIN1045_1

	''' <summary>Überladen des Konstruktors zur Initialisierung des DBDesignCodes.</summary>
	''' <param name="connectionString">Gibt die Verbindungszeichenfolge zur Datenbank an (nur HDB Sprache).</param>
	Sub New(serviceProvider As IServiceProvider, connectionString As String)
		MyBase.New(serviceProvider, connectionString)
	End Sub

End Class
