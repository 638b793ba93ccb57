' Declares a notifying service that returns a name and an index string for a given property name.
Imports System.ComponentModel
Imports SellaVia.Common
Imports SellaVia.Validating


Public Interface ITVName
    Inherits SellaVia.Common.IService, INotifyPropertyChanged

    Function getName(ByVal propertyName As String) As String
    Function getIndex(ByVal propertyName As String) As String

End Interface
