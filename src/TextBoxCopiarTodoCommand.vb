Imports System.Reflection
Imports System.Windows.Controls

''' <summary>
''' Command that copies the whole text of a TextBox to the clipboard without leaving the user's
''' selection changed.
''' </summary>
Public NotInheritable Class TextBoxCopiarTodoCommand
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
        ComandoDescripcion = "Copiar todo el contenido del textBox en el portapapeles"

    End Sub

#End Region

#Region "Command Methods"

    Private Sub cmdExecute(parameter As Object)
        If Not IsNothing(parameter) Then
            Dim tb As TextBox = TryCast(parameter, TextBox)
            If Not IsNothing(tb) Then
                If tb.Text.Length > 0 Then
                    ' SelectAll replaces the selection and caret, so they are captured first and
                    ' restored after the copy.
                    Dim currentSelectionStart As Integer = tb.SelectionStart
                    Dim currentSelectionLength As Integer = tb.SelectionLength
                    Dim currentCaretIndex As Integer = tb.CaretIndex
                    tb.SelectAll()
                    ' Copy works on the current selection, which is why SelectAll must run before
                    ' it.
                    tb.Copy()
                    ' The caret goes first: setting it afterwards would collapse the selection.
                    tb.CaretIndex = currentCaretIndex
                    tb.SelectionStart = currentSelectionStart
                    tb.SelectionLength = currentSelectionLength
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
                    ' Disabled for an empty box or a parameter that is not a TextBox, so an empty
                    ' copy never reaches the clipboard.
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
