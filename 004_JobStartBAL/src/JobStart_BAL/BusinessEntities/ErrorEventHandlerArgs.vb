Namespace JobStart_BAL.BusinessEntities
''' <summary>
''' Arguments of IBusinessEntity's ErrorAdded event.
''' </summary>
Public Class ErrorEventHandlerArgs
    Inherits EventArgs
End Class
End Namespace
