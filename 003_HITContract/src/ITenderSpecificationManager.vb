' Declares a service that exposes a tender specification list together with parameterless Show and
' Print operations.
Imports SellaVia.Common
Imports SellaVia.Common.Maths
Imports System.Windows.Forms

'*****************************************************************************************************

Public Interface ITenderSpecificationManager
    Inherits IService

    ReadOnly Property TenderSpecificationListy As ITenderSpecificationListy


    Sub Show()
    Sub Print()
End Interface
