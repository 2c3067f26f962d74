Imports System.Reflection
Imports System.Windows

''' <summary>
''' Command that shows a message box saying the chosen option is not available. It cannot be
''' subclassed.
''' </summary>
Public NotInheritable Class OpcionNoImplementadaCommand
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
        ' The predicate ignores its parameter, so the command is enabled for any binding,
        ' including one with no parameter.
        _canExecuteAction = Function(param) cmdCanExecute(param)
        ComandoNombre = System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name
        ComandoDescripcion = "Opción No Implementada"

    End Sub

#End Region

#Region "Command Methods"

    Private Sub cmdExecute(parameter As Object)
        ' RightAlign right-aligns the message text. MessageBoxResult.OK is the default result,
        ' which is also the only button offered.
        MessageBox.Show("Esta opción no está implementada", "Opción no implementada", MessageBoxButton.OK, MessageBoxImage.Asterisk, MessageBoxResult.OK, MessageBoxOptions.RightAlign)
    End Sub

    ''' <summary>
    ''' Método que determina si el comando puede ser o no ejecutado
    ''' </summary>
    ''' <param name="parameter"></param>
    ''' <returns></returns>
    ''' <remarks>Siempre queremos que se pueda ejecutar por lo que devolvemos el valor True</remarks>
    Private ReadOnly Property cmdCanExecute(parameter As Object) As Boolean
        Get
            ' A constant True means this command never needs RequerySuggested updates, but
            ' handlers are still attached because a predicate is set.
            Return True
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
