Namespace LayerAccesoDatos
''' <summary>
''' Tipo de Exception considerado Funcional en todas las tareas CRUD 
''' </summary>
<Serializable> Public Class CRUDException
    Inherits Exception
    '
    ' Para crear Excepptions se utilizan cuatro constructores que debe ser consistentes con todos los objetos
    '   Externo  <--  Interno
    '
    Public Sub New()
    End Sub
    ''' <summary>
    ''' The base constructor runs first; a blank message then makes the constructor throw
    ''' ArgumentException instead of creating this exception.
    ''' </summary>
    Public Sub New(ByVal message As String)
        MyBase.New(message)
        If String.IsNullOrWhiteSpace(message) Then
            Throw New ArgumentException("Falta un mensaje describiendo el error", message)
        End If
    End Sub
    Public Sub New(ByVal innerException As Exception)
        MyBase.New(innerException?.Message, innerException)
        If innerException Is Nothing Then
            Throw New ArgumentException("Falta el objeto 'Exception' que contiene el error", innerException)
        End If
    End Sub
    ''' <summary>
    ''' Both a non-blank message and an inner exception are required; otherwise ArgumentException is
    ''' thrown.
    ''' </summary>
    Public Sub New(ByVal message As String,
                   ByVal innerException As Exception)
        MyBase.New(message, innerException)
        If String.IsNullOrWhiteSpace(message) Then
            Throw New ArgumentException("Falta un mensaje describiendo el error", message)
        End If
        If innerException Is Nothing Then
            Throw New ArgumentException("Falta el objeto 'Exception' que contiene el error", innerException)
        End If
    End Sub
    ''' <summary>
    ''' Needed so that a Serializable exception can be deserialized.
    ''' </summary>
    Protected Sub New(info As Runtime.Serialization.SerializationInfo, context As Runtime.Serialization.StreamingContext)
        MyBase.New(info, context)
    End Sub

End Class
End Namespace
