''' <summary>
''' Event data pairing a command parameter with the exception its execution raised, if any. IsValid
''' is True exactly when no exception was supplied. Exception is exposed as Object, so callers must
''' cast it to Exception to use its members.
''' </summary>
Public Class DelegateCommandEjecutadoEventArgs
    Inherits EventArgs

    Private _ex As Exception = Nothing
    Private _parameter As Object = Nothing

    Public ReadOnly Property Exception() As Object
        Get
            Return _ex
        End Get
    End Property
    Public ReadOnly Property Parameter() As Object
        Get
            Return _parameter
        End Get
    End Property
    Public ReadOnly Property IsValid() As Boolean
        Get
            If _ex Is Nothing Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property
    Public Sub New(ByVal parameter As Object, ByVal ex As Exception)
        _ex = ex
        _parameter = parameter
    End Sub

End Class
