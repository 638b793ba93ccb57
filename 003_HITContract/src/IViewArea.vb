''' <summary>
''' Declares a view area that gives access to one Windows Forms control.
''' </summary>
Public Interface IViewArea

    ReadOnly Property MainControl() As Windows.Forms.Control


End Interface
