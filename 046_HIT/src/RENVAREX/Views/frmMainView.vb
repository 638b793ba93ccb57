Namespace RENVAREX.Views
''' <summary>
''' The main view area that ViewAreaFactory hands to the classic main window: the graphic windows
''' (edit, FEM, 3D) of the graphic service, docked into tabs.
''' </summary>
Public Class frmMainView
    Inherits frmTabWindow
End Class
End Namespace
