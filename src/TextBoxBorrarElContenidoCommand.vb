Imports System.Reflection
Imports System.Windows.Controls
Imports System.Windows.Input

''' <summary>
''' Command that clears a TextBox passed as the command parameter. It is enabled only while that box
''' holds text.
''' </summary>
Public Class TextBoxBorrarElContenidoCommand
    Inherits H_RenameImagenes2021.DelegateCommand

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
        _canExecuteAction = Function(param) cmdCanExecute(param)
        ' Ctrl+D only takes effect once this gesture is added to an input binding.
        KeyGesture = New KeyGesture(System.Windows.Input.Key.D, System.Windows.Input.ModifierKeys.Control, "Borrar [Ctrl+D]")
        ComandoNombre = System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name
        ComandoDescripcion = "Borra el contenido de texto de un control textBox pasado por parámetro"
    End Sub

#End Region

#Region "Command Methods"

    Private Sub cmdExecute(parameter As Object)
        If Not IsNothing(parameter) Then
            Dim tb As TextBox = TryCast(parameter, TextBox)
            If Not IsNothing(tb) Then
                ' Execute repeats the CanExecute checks because it can be called directly, and a
                ' non-TextBox parameter or an empty box is then a no-op.
                If tb.Text.Length > 0 Then
                    tb.Clear()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Método que determina si el comando puede ser o no ejecutado
    ''' </summary>
    ''' <param name="parameter"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private ReadOnly Property cmdCanExecute(parameter As Object) As Boolean
        Get
            Dim resultado As Boolean = False
            If Not IsNothing(parameter) Then
                Dim tb As TextBox = TryCast(parameter, TextBox)
                If Not IsNothing(tb) Then
                    ' An empty box disables a bound button. The state is re-evaluated on each
                    ' RequerySuggested, for instance after typing.
                    If tb.Text.Length > 0 Then
                        resultado = True
                    End If
                End If
            End If
            Return resultado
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
