Namespace JobStart_BAL.BusinessEntities
''' <summary>
''' The entity a DataChangedEventsArgs carries in its BE property.
''' </summary>
Public Class BaseEntity
End Class
End Namespace
