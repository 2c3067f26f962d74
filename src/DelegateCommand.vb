#Region "Namespace"

Imports System.Reflection
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input

Imports H_RenameImagenes2021.LayerModelo
Imports SU_Wpf_MyLibraries.SU_Wpf_MyLibraries.ModeloValidatorUtility
#End Region

''' <summary>
''' Command built from an execute action and an optional CanExecute predicate. Subclasses assign the
''' protected fields in their own constructors instead of passing delegates in.
''' </summary>
Public Class DelegateCommand
    Implements ICommand
    Implements IDisposable

#Region "Constructors"

    ''' <summary>
    ''' Protected so that only subclasses can build a command without an action. They must set
    ''' _executeAction before Execute runs, because Execute calls it with no null check.
    ''' </summary>
    Protected Sub New()
    End Sub
    Sub New(execAction As Action(Of Object))
        _executeAction = execAction
    End Sub

    Sub New(execAction As Action(Of Object), canExecFunc As Predicate(Of Object))
        _executeAction = execAction
        _canExecuteAction = canExecFunc
    End Sub
#End Region

#Region "Propiedades a rellenar en los Factories"
    Public Property ComandoNombre As String = String.Empty
    Public Property ComandoDescripcion As String = String.Empty
    Public Property KeyGesture As KeyGesture = Nothing

    ''' <summary>
    ''' When True, Execute raises ExecuteStart and ExecuterCompleted around the action. Any
    ''' exception from the action is then caught and handed to ExecuterCompleted instead of reaching
    ''' the caller.
    ''' </summary>
    Public Property DispararEventosExecuterStartCompleted As Boolean = False
#End Region

#Region "Properties"

    ''' <summary>
    ''' Returns this same instance typed as ICommand, so bindings can reach the command through a
    ''' property.
    ''' </summary>
    Public ReadOnly Property GetCommand As ICommand
        Get
            Return Me
        End Get
    End Property

#End Region

#Region "Storage"

    Protected _canExecuteAction As Predicate(Of Object) = Nothing
    Protected _executeAction As Action(Of Object) = Nothing

#End Region

#Region "Events to respond"

    ''' <summary>
    ''' Handlers are hooked to CommandManager.RequerySuggested only when a predicate exists. Without
    ''' one, CanExecute is always True and never needs re-querying. A handler added while the
    ''' predicate is still Nothing is ignored.
    ''' </summary>
    Public Custom Event CanExecuteChanged As EventHandler Implements ICommand.CanExecuteChanged
        AddHandler(value As EventHandler)
            If Not IsNothing(_canExecuteAction) Then
                AddHandler CommandManager.RequerySuggested, value
            End If
        End AddHandler
        RemoveHandler(value As EventHandler)
            If Not IsNothing(_canExecuteAction) Then
                RemoveHandler CommandManager.RequerySuggested, value
            End If
        End RemoveHandler
        RaiseEvent(sender As Object, e As EventArgs)

        End RaiseEvent
    End Event
    ''' <summary>
    ''' If the CanExecute action is not specified, default to true
    ''' otherwise defer to the specified pointer to the CanExecute
    ''' function
    ''' </summary>
    ''' <param name="parameter"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CanExecute(parameter As Object) As Boolean Implements ICommand.CanExecute
        Dim retVal As Boolean = False

        ' If the Command has not been initialized with a
        ' CanExecute pointer, default to true
        If (_canExecuteAction Is Nothing) Then
            retVal = True
        Else
            ' Assume that a method has been specified. Evaluate it
            ' and set the return value accordingly
            retVal = _canExecuteAction(parameter)
        End If
        Return retVal
    End Function

    ''' <summary>
    ''' Defer the call to the specified execute action
    ''' and raise an event after the action has been
    ''' deferred to.
    ''' </summary>
    ''' <param name="parameter"></param>
    ''' <remarks></remarks>
    Public Sub Execute(parameter As Object) Implements ICommand.Execute
        ' Without the event flag, an exception thrown by the action propagates straight to the
        ' caller.
        If Not DispararEventosExecuterStartCompleted Then
            _executeAction(parameter)
        Else
            Dim ex As Exception = Nothing
            Try
                OnExecuteStart(parameter)
                _executeAction(parameter)
            Catch ec As Exception
                ' When the caught exception wraps another one, the inner exception is reported, so
                ' handlers see the underlying cause rather than the wrapper.
                If ec.InnerException Is Nothing Then
                    ex = ec
                Else
                    ex = ec.InnerException
                End If
            Finally
                ' Runs whether the action succeeded (ex is Nothing) or failed. It also runs if an
                ' ExecuteStart handler throws, in which case the action never ran.
                OnExecuteCompleted(parameter, ex)
            End Try
        End If

    End Sub

#End Region

#Region " Evento que notifica el modelo "
    ''' <summary>
    ''' Evento que lanza el DelegateCommand 'Comando' cuando va a marchar la Execute Action o Func.
    ''' El controlador de este evento es el ModeloVista y en este caso quien la recibe es la MainWindow
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks>FORMA 2: cuerpo clase Modelo. Declaración del evento</remarks>
    Public Event ExecuteStart As EventHandler(Of DelegateCommandEjecutadoEventArgs)
    ''' <summary>
    ''' Evento que se produce cuando ya se acaba de ejecutar la Execute Action o Func del DelegateCommand
    ''' El controlador de este evento es el ModeloVista y en este caso quien la recibe es la MainWindow
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks>Es el cuerpo de mi clase Modelo. Declaración del evento</remarks>
    Public Event ExecuterCompleted As EventHandler(Of DelegateCommandEjecutadoEventArgs)

    Private Sub OnCanExecuteChanged()
        RaiseEvent CanExecuteChanged(Me, EventArgs.Empty)
    End Sub
    Private Sub OnExecuteStart(parameter As Object)
        RaiseEvent ExecuteStart(Me, New DelegateCommandEjecutadoEventArgs(parameter, Nothing))
    End Sub
    Private Sub OnExecuteCompleted(parameter As Object, ex As Exception)
        RaiseEvent ExecuterCompleted(Me, New DelegateCommandEjecutadoEventArgs(parameter, ex))
    End Sub

#End Region

#Region "Proceso de Disposing usando el patrón Disposable adaptado a VB"
    ''' <summary>
    ''' Para saber si esta disposed el objeto
    ''' </summary>
    Protected _disposedValue As Boolean 'to detect redundant calls          

    Public ReadOnly Property IsDisposed As Boolean
        Get
            Return _disposedValue
        End Get
    End Property

    ''' <summary>
    ''' No hace falta liberar recursos aqui ya se liberan los de las clases hijas y al llamarse
    ''' siempre las destructoras de las clases hijas primero ya que el destructor de esta clase es virtual
    ''' tiene preferencia el destructor de la clase hija pues
    ''' </summary>
    ''' <remarks>Por eso cuando se llama a la liberacion de recursos de Modelo se llama realmente primero a los recursos de la clase mas especializada</remarks>
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' The flag is set before any cleanup, so a second Dispose call does nothing.
        If Not Me._disposedValue Then
            Me._disposedValue = True

            If disposing Then
                ' aqui cogeria los managed resources (otras clases de controles de windows, fuentes, pinceles ... tlod o que implemente dispose asi como los unmanaged resources)
                ' -------------------------------------------------------------------------------------------------------------------------------------------------------------

                If Not IsNothing(_executeAction) Then
                    ' Dropping the delegates releases the objects their targets reference. After
                    ' this, Execute must not be called.
                    _executeAction = Nothing
                End If
                If Not IsNothing(_canExecuteAction) Then
                    _canExecuteAction = Nothing
                End If
                If Not IsNothing(KeyGesture) Then
                    KeyGesture = Nothing
                End If
            End If


            ' -------------------------------------------------------------------------------------------------------------------------------------------------------------
            ' liberación de unmanaged resources
            ' aqui iria codigo para liberar < unmanaged resources >    (si tengo punteros a recursos no manejados o recursos no manejados son referencias)
            ComandoNombre = Nothing
            ' These resets run whether disposing is True or False.
            ComandoDescripcion = Nothing
            DispararEventosExecuterStartCompleted = False
        End If
    End Sub

    ''' <summary>
    ''' Dispose pattern just one simple void method for releasing unmanaged and managed resources
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region

End Class
