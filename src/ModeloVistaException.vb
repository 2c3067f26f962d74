''' <summary>
''' A serializable exception base whose constructors are all Protected, so it can be created only
''' through subclasses. The message and inner-exception constructors reject a blank message or a
''' missing inner exception with ArgumentNullException. These checks run after the base constructor,
''' and the serialization constructor does no checks.
''' </summary>
<Serializable>
Public Class ModeloVistaException
    Inherits Exception

    Protected Sub New()
        MyBase.New
    End Sub
    Protected Sub New(ByVal message As String)
        MyBase.New(message)
        If (String.IsNullOrWhiteSpace(message)) Then Throw New ArgumentNullException("message")
    End Sub
    Protected Sub New(ByVal innerException As Exception)
        MyBase.New(Nothing, innerException)
        If (innerException Is Nothing) Then Throw New ArgumentNullException("inner")
    End Sub
    Protected Sub New(ByVal message As String, ByVal innerException As Exception)
        MyBase.New(message, innerException)
        If (String.IsNullOrWhiteSpace(message)) Then Throw New ArgumentNullException("message")
        If (innerException Is Nothing) Then Throw New ArgumentNullException("inner")
    End Sub
    Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        MyBase.New(info, context)
    End Sub
End Class
