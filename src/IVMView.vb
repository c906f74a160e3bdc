''' <summary>
''' View contract of the Vendor Management navigation entry. Access tells whether the user may
''' enter the area.
''' </summary>
Public Interface IVMView
    Property Access() As Boolean
End Interface
