Imports System.Reflection
''' <summary>
''' Command that hands a URL string to Process.Start. It is enabled only for a well-formed absolute
''' URI.
''' </summary>
Public Class InternetProcessStartUrlCommnad
    Inherits DelegateCommand

#Region "Constructor"

    ''' <summary>
    ''' Constructores que pondremos visibles y accesibles.
    ''' </summary>
    ''' <remarks>
    ''' A través de ellos recibiremos los métodos de tipo Action que ejecutarán la acción
    ''' asignada al comando.
    ''' </remarks>
    Public Sub New()
        _executeAction = AddressOf cmdExecute
        ' cmdCanExecute is a property with a parameter, so it cannot be passed with AddressOf and
        ' is wrapped in a lambda instead.
        _canExecuteAction = Function(param) cmdCanExecute(param)
        ' Inside a constructor, DeclaringType is the class declaring it, so this always yields
        ' "InternetProcessStartUrlCommnad".
        ComandoNombre = System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name
        ComandoDescripcion = "Pone en marcha la Uri recibida a través del parámetro, la idea es que sea una canción"
    End Sub

#End Region

#Region "Command Methods"

    Private Sub cmdExecute(parameter As Object)
        If Not IsNothing(parameter) Then
            Dim cadena As String = TryCast(parameter, String)
            If Not IsNothing(cadena) Then
                If Not String.IsNullOrWhiteSpace(cadena) Then
                    ' Execute only checks for a non-blank string; URI validity is enforced by
                    ' CanExecute alone.
                    Process.Start(New ProcessStartInfo(cadena) With {.UseShellExecute = True})
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Método que determina si el comando puede ser o no ejecutado
    ''' </summary>
    ''' <param name="parameter"></param>
    ''' <returns></returns>
    ''' <remarks>
    ''' Se dejará que siempre se pueda ejecutar ya que hacer una validación potente, implicaría
    ''' complicar el programa, pero en este caso, basta con que se pase una url
    ''' </remarks>
    Private ReadOnly Property cmdCanExecute(parameter As Object) As Boolean
        Get
            If Not IsNothing(parameter) Then
                Dim cadena As String = TryCast(parameter, String)
                If Not IsNothing(cadena) Then
                    'validamos que sea una cadena válida en forma de Url.
                    Dim direccion As Uri = Nothing
                    If Uri.TryCreate(cadena, UriKind.Absolute, direccion) Then
                        ' A string can parse as an absolute Uri and still fail here, for example
                        ' when its path contains an unescaped space.
                        Return direccion.IsWellFormedOriginalString()
                    Else
                        Return False
                    End If
                Else
                    Return False
                End If
            Else
                Return False
            End If
        End Get
    End Property

#End Region


#Region "Proceso de Disposing usando el patrón Disposable adaptado a VB"

    Protected Overrides Sub Dispose(disposing As Boolean)
        If Not Me._disposedValue Then
            Me._disposedValue = True

            If disposing Then
                ' aqui cogeria los managed resources (otras clases de controles de windows, fuentes, pinceles ... tlod o que implemente dispose asi como los unmanaged resources)
                ' -------------------------------------------------------------------------------------------------------------------------------------------------------------
            End If

            ' -------------------------------------------------------------------------------------------------------------------------------------------------------------
            ' liberación de unmanaged resources
            ' aqui iria codigo para liberar < unmanaged resources >    (si tengo punteros a recursos no manejados o recursos no manejados son referencias)
            MyBase.Dispose(True)
        End If
    End Sub

#End Region

End Class
