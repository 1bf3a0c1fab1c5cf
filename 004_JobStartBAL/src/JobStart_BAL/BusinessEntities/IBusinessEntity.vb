' Sets the contract for business entities. They load by integer id, validate, save (optionally
' inside a caller's transaction) and report problems through error events and an Errors array of
' property and message pairs.
Namespace JobStart_BAL.BusinessEntities
Public Interface IBusinessEntity

    'events
    Event ErrorAdded As ErrorEventHandler
    Event ErrorsCleared As ErrorsClearedEventHandler
    'properties
    ReadOnly Property Errors() As [Error]()
    Property Parent() As Object
    'methods
    Function HasErrors() As Boolean
    Sub Load(ByVal ID As Integer)
    Function Save(Optional ByVal trn As IDbTransaction = Nothing) As Boolean
    Function Validate() As Boolean

    'delegates
    Delegate Sub ErrorEventHandler(ByVal sender As Object, ByVal ee As ErrorEventHandlerArgs)
    Delegate Sub ErrorsClearedEventHandler( )

    'nested types
    Structure [Error]
        Dim PropertyName As String
        Dim Message As String
    End Structure

End Interface
End Namespace
