' Wraps a view-area implementation whose assembly and class names come from the application
' settings. If creating it fails for any reason, the wrapped instance stays Nothing and
' MainControl returns Nothing.
Imports HIT.Contract
Imports System.Configuration

Public Class ViewArea
    Implements IViewArea

    Private _ViewArea As IViewArea

    Public Sub New()
        Try
            ' Activator.CreateInstance with an assembly name and a type name returns an
            ' ObjectHandle; Unwrap gives the created object, which is then cast to IViewArea.
            _ViewArea = CType(Activator.CreateInstance(ConfigurationManager.AppSettings("IViewAreaFactory.Assembly"),
                        ConfigurationManager.AppSettings("IViewAreaFactory.Class")).Unwrap(), IViewArea)
        Catch ex As Exception
            _ViewArea = Nothing
        End Try
    End Sub

    Public ReadOnly Property MainControl As Control Implements IViewArea.MainControl
        Get
            If _ViewArea IsNot Nothing Then
                Return _ViewArea.MainControl
            Else
                Return Nothing
            End If
        End Get
    End Property
End Class
