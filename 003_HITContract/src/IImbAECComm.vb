' Declares a service contract made of a culture, input, temporary and output path settings and
' five step methods, with Init taking string arguments. Nothing in the interface enforces an order
' among the steps.
Imports SellaVia.Common
Imports System.Globalization

''' <summary>
''' Has the (sender, args) shape of an event handler, so it can type an event that carries
''' NotifyInformationEventArgs.
''' </summary>
Public Delegate Sub NotifyInformationEventHandler(ByVal sender As Object, ByVal args As NotifyInformationEventArgs)

Public Interface ImbAECService
    Inherits SellaVia.Common.IService

    ReadOnly Property Culture() As CultureInfo

    ReadOnly Property TmpFileName() As String
    ReadOnly Property TmpOutputPath() As String
    ReadOnly Property OutputPrefix() As String
    ReadOnly Property InputPath() As String
    ReadOnly Property InputFilename() As String

    ReadOnly Property Version As String '// Folge der Formelbibliothek

    Sub Init(ByVal args() As String)
    Sub Load()
    Sub Calculation()
    Sub Print()
    Sub Save()

End Interface
