' Legacy model of tension bars and a partial factory for them. A TensionBar stores a diameter, a
' length, one point built from dx and y, and a bar type. TensionBars collects such bars in a list
' through Add. TensionBarFactory keeps a connection and a service provider. It can map a database
' bar type against the project's design code, and it reads the current HitPosition from the view
' controller's model.
Imports HIT.Contract.Old
Imports FentaVan.Extensions
Imports SellaVia.Common
Imports OleDb = JetOleDb

Namespace Old
	Public Class TensionBar
		Implements ITensionBar

		Private _ds As Double
		Private _l As Double
		Private _dxPoints As IdxPoint
		Private _barType As Integer

		Public ReadOnly Property ds() As Double Implements ITensionBar.ds
			Get
				ds = _ds
			End Get
		End Property

		Public ReadOnly Property dxPoint() As IdxPoint Implements ITensionBar.dxPoint
			Get
				dxPoint = _dxPoints
			End Get
		End Property

		Public ReadOnly Property l() As Double Implements ITensionBar.l
			Get
				l = _l
			End Get
		End Property

		Public Sub New(ds As Double, l As Double, dx As Double, y As Double, barType As Integer)
			_ds = ds
			_l = l
			_dxPoints = New dxPoint(dx, y)
			_barType = barType
		End Sub

		Public ReadOnly Property BarType() As Integer Implements ITensionBar.BarType
			Get
				BarType = _barType
			End Get
		End Property
	End Class

	Public Class TensionBarFactory
		Implements IDisposable

		Private m_connection As OleDb.OleDbConnection
		''' <summary>
		''' Dienstanbieter.
		''' </summary>
		Private ReadOnly m_serviceProvider As IServiceProvider
		Private disposedValue As Boolean = False        ' Ermittelt überflüssige Aufrufe

		''' <summary>
		''' The connection is stored as given; the factory neither opens nor closes it.
		''' </summary>
		Public Sub New(ByRef connection As JetOleDb.OleDbConnection,
									 serviceProvider As IServiceProvider)
			m_connection = connection.ThrowIfNull("connection")
			m_serviceProvider = serviceProvider.ThrowIfNull("serviceProvider")
		End Sub

		' IDisposable
		Protected Overridable Sub Dispose(disposing As Boolean)
			If Not Me.disposedValue Then
				m_connection = Nothing
			End If
			Me.disposedValue = True
		End Sub

		' Dieser Code wird von Visual Basic hinzugefügt, um das Dispose-Muster richtig zu implementieren.
		Public Sub Dispose() Implements IDisposable.Dispose
			' Ändern Sie diesen Code nicht. Fügen Sie oben in Dispose(ByVal disposing As Boolean) Bereinigungscode ein.
			Dispose(True)
			GC.SuppressFinalize(Me)
		End Sub

		''' <summary>
		''' Only type 1 depends on the design code. For example, dbBarType 1 gives 0 when IsHit1 is
		''' false and 1 when it is true, while 3 is returned as 3.
		''' </summary>
		Private Function GetBarType(dbBarType As Integer, designCode As Project.DesignCode) As Integer
			Dim number As Integer = dbBarType
			Select Case number
				Case 1
					If Not designCode.IsHit1 Then
						Return 0
					Else
						Return 1
					End If
				Case Else
					Return dbBarType
			End Select
		End Function

		''' <summary>
		''' Throws InvalidOperationException when no IViewController is registered or its model is
		''' null. DirectCast throws InvalidCastException when the model is not a HitPosition.
		''' </summary>
		Private Function GetCurrentPosition() As Project.HitPosition
			Dim viewController As IViewController = m_serviceProvider.GetService(Of IViewController)()
			If ReferenceEquals(viewController, Nothing) Then
				Throw New InvalidOperationException("ViewController kann nicht ermittelt werden.")
			End If
			Dim model As IModel = viewController.Model
			If ReferenceEquals(model, Nothing) Then
				Throw New InvalidOperationException("Das Model des ViewControllers ist null.")
			End If
			Return DirectCast(model, Project.HitPosition)
		End Function
	End Class


	Public Class TensionBars
		Implements ITensionBars

		Private _BarList As List(Of ITensionBar)

		Public ReadOnly Property BarList() As List(Of ITensionBar) Implements ITensionBars.BarList
			Get
				BarList = _BarList
			End Get
		End Property

		Public Sub New()
			_BarList = New List(Of ITensionBar)
		End Sub

		Public Sub Add(ds As Double, l As Double, dx As Double, y As Double, barType As Integer) Implements ITensionBars.Add
			_BarList.Add(New TensionBar(ds, l, dx, y, barType))
		End Sub
	End Class
End Namespace
