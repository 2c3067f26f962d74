Imports System.Reflection
Imports System.Windows.Controls
Imports System.Windows.Input

''' <summary>
''' Command that opens a file dialog and writes the chosen path into the TextBox passed as the
''' parameter.
''' </summary>
Public NotInheritable Class TextBoxLoadNombreFicheroCommand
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
        ComandoNombre = System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name
        ComandoDescripcion = "Buscar un nombre de fichero en el disco duro con un cuadro [OpenFileDialog] y " & vbCrLf &
                             "                                          cargarlo en un control TextBox recibido por parámetro"
        ' Shares the Ctrl+A gesture with MenuArchivoSaveAsCommand.
        KeyGesture = New KeyGesture(System.Windows.Input.Key.A, System.Windows.Input.ModifierKeys.Control, "Examinar disco [Ctrl+A]")
    End Sub

#End Region

#Region "Command Methods"

    Private Sub cmdExecute(parameter As Object)
        If Not IsNothing(parameter) Then
            Dim tb As TextBox = TryCast(parameter, TextBox)
            If Not IsNothing(tb) Then
                Dim openFileDialog As Microsoft.Win32.OpenFileDialog = New Microsoft.Win32.OpenFileDialog()
                openFileDialog.Title = "Abrir archivo ..."
                If Not String.IsNullOrEmpty(tb.Text) Then
                    ' Pre-filling the dialog with the current text lets it open on the path
                    ' already typed. An empty box leaves the dialog's default.
                    openFileDialog.FileName = tb.Text

                End If
                openFileDialog.Filter = "Todos los archivos (*.*)|*.*"
                openFileDialog.FilterIndex = 1
                ' The dialog itself rejects a non-existent folder or an invalid name before OK can
                ' be accepted.
                openFileDialog.CheckPathExists = True
                openFileDialog.ValidateNames = True
                Dim result As Boolean? = openFileDialog.ShowDialog()
                ' ShowDialog returns a nullable Boolean. Only True, meaning the user confirmed,
                ' writes back, so cancelling or closing leaves the text untouched.
                If result IsNot Nothing AndAlso result.Value Then
                    tb.Text = openFileDialog.FileName
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Método que determina si el comando puede ser o no ejecutado
    ''' </summary>
    ''' <param name="parameter"></param>
    ''' <returns></returns>
    ''' <remarks>Siempre queremos que se pueda ejecutar por lo que devolvemos el valor True</remarks>
    Private ReadOnly Property cmdCanExecute(parameter As Object) As Boolean
        Get
            ' Always enabled, even for a parameter that is not a TextBox; Execute then does
            ' nothing.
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
