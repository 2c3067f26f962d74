Imports System.Reflection
Imports System.Windows.Controls
Imports System.Windows.Input

''' <summary>
''' Command that claims the Ctrl+A gesture and reports its own class name and description.
''' </summary>
Public Class MenuArchivoSaveAsCommand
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
        _canExecuteAction = Function(param) cmdCanExecute(param)
        ' Uses the same Ctrl+A gesture as TextBoxLoadNombreFicheroCommand.
        KeyGesture = New KeyGesture(System.Windows.Input.Key.A, System.Windows.Input.ModifierKeys.Control, "Examinar disco [Ctrl+A]")
        ' Resolves to the constructor's declaring class, "MenuArchivoSaveAsCommand", even when it
        ' is called from a subclass.
        ComandoNombre = System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name
        ComandoDescripcion = "llama al método Save As del modelo. Recibe un objeto ModeloVista que contiene la referencia al modelo"
    End Sub

#End Region

#Region "Command Methods"

    Private Sub cmdExecute(parameter As Object)
    End Sub

    ''' <summary>
    ''' Método que determina si el comando puede ser o no ejecutado
    ''' </summary>
    ''' <param name="parameter"></param>
    ''' <returns></returns>
    ''' <remarks>
    ''' </remarks>
    Private ReadOnly Property cmdCanExecute(parameter As Object) As Boolean
        Get
            If IsNothing(parameter) Then
                Return False
            Else
                Return New ValidationResult(False, "Error indefinido").IsValid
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
