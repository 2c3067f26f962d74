' Backs a WPF settings panel with a sequence-number text box, an interval text box and three check
' boxes. Two of the check boxes, underscore and hyphen insertion, exclude each other. Every edit
' in those controls is turned into one bubbling ZValueChanged routed event, so a containing
' element can react without knowing the inner controls. The Memento property takes or applies a
' snapshot of the whole panel as an AjustesDeFormatoMemento. The Caretaker members move that
' snapshot to and from an INI file named after the running module, in a section named after the
' class. The panel reloads itself when initialized, and saves only when a caller invokes
' CaretakerGuardarMemento or the reset handler runs.
Imports Dll_Wpf_UC_Libreria_2020.Util.Ini
Imports System.Globalization
Imports System.IO
Imports System.Reflection
Imports System.Text
Imports System.Windows
Imports System.Windows.Controls

''' <summary>
''' Every instance reads the same INI section, its class name, so two instances in one application
''' load the same stored settings.
''' </summary>
Public Class UC_AjustesDeFormato
    Inherits System.Windows.Controls.UserControl
    Public Sub New()
        InitializeComponent()
    End Sub
    ''' <summary>
    ''' Runs after InitializeComponent has built the child controls, so the restore has targets. The
    ''' restore fires the change handlers, so ZValueChanged is raised during startup. An INI read
    ''' failure is logged and rethrown from here.
    ''' </summary>
    Private Sub UC_AjustesDeFormato_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized
        'Una vez pintado el diálogo, recuperamos de nuevo lo que tenía al cerrar nuestra aplicación
        CaretakerRestaurarMemento()
    End Sub

#Region "Eventos NotificationObject"
#Region "Declaración de eventos que vamos a lanzar"
    ''' <summary>
    ''' Handlers are stored by the WPF routed-event system rather than in a delegate field. That is
    ''' why the RaiseEvent block is empty and OnValueChanged raises through UIElement.RaiseEvent
    ''' instead.
    ''' </summary>
    Public Custom Event ZValueChanged As RoutedEventHandler
        AddHandler(value As RoutedEventHandler)
            Me.AddHandler(ZValueChangedEventArgs, value)
        End AddHandler
        RemoveHandler(value As RoutedEventHandler)
            Me.RemoveHandler(ZValueChangedEventArgs, value)
        End RemoveHandler
        RaiseEvent(sender As Object, e As EventArgs)
        End RaiseEvent
    End Event
#End Region
#Region "Creación de rutinas que lanza eventos"
    Protected Sub OnValueChanged()
        ' The source is this control, and with Bubble routing the event travels up through each
        ' ancestor until one marks it handled.
        Me.RaiseEvent(New RoutedEventArgs(UC_AjustesDeFormato.ZValueChangedEventArgs))
    End Sub
    ''' <summary>
    ''' Registered once for the type under the name ZValueChanged. Despite the field name, it holds
    ''' the RoutedEvent identifier, not event arguments.
    ''' </summary>
    Private Shared ReadOnly ZValueChangedEventArgs As RoutedEvent = EventManager.RegisterRoutedEvent("ZValueChanged", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(UC_AjustesDeFormato))
#End Region
    ''' <summary>
    ''' Each text and check handler follows the same pattern. It skips the work if the named field
    ''' is still Nothing, as it can be while the XAML is being loaded. Otherwise it announces the
    ''' change and marks the original event handled, so only ZValueChanged carries it upward.
    ''' </summary>
    Private Sub TextBoxNumeroDeSecuencia_TextChanged(sender As Object, e As TextChangedEventArgs) Handles textBoxNumeroDeSecuencia.TextChanged
        If (Me.textBoxNumeroDeSecuencia Is Nothing) Then Return
        OnValueChanged()
        e.Handled = True
    End Sub
    Private Sub CheckBoxConservarNumeroSecuencia_Checked(sender As Object, e As RoutedEventArgs) Handles checkBoxConservarNumeroSecuencia.Checked
        If (Me.checkBoxConservarNumeroSecuencia Is Nothing) Then Return
        OnValueChanged()
        e.Handled = True
    End Sub
    Private Sub CheckBoxConservarNumeroSecuencia_Unchecked(sender As Object, e As RoutedEventArgs) Handles checkBoxConservarNumeroSecuencia.Unchecked
        If (Me.checkBoxConservarNumeroSecuencia Is Nothing) Then Return
        OnValueChanged()
        e.Handled = True
    End Sub
    Private Sub CheckBoxFormatoInsertarSubrayado_Checked(sender As Object, e As RoutedEventArgs) Handles checkBoxFormatoInsertarSubrayado.Checked
        If (Me.checkBoxFormatoInsertarSubrayado Is Nothing) Then Return
        If (Me.checkBoxFormatoInsertarGuion Is Nothing) Then Return
        ' Checking underscore clears hyphen, and that uncheck runs the hyphen Unchecked handler.
        ' So one click on underscore while hyphen is on raises ZValueChanged twice.
        If (Me.checkBoxFormatoInsertarGuion.IsChecked) Then Me.checkBoxFormatoInsertarGuion.IsChecked = False
        OnValueChanged()
        e.Handled = True
    End Sub
    Private Sub CheckBoxFormatoInsertarSubrayado_Unchecked(sender As Object, e As RoutedEventArgs) Handles checkBoxFormatoInsertarSubrayado.Unchecked
        If (Me.checkBoxFormatoInsertarSubrayado Is Nothing) Then Return
        OnValueChanged()
        e.Handled = True
    End Sub
    Private Sub checkBoxFormatoInsertarGuion_Checked(sender As Object, e As RoutedEventArgs) Handles checkBoxFormatoInsertarGuion.Checked
        If (Me.checkBoxFormatoInsertarSubrayado Is Nothing) Then Return
        If (Me.checkBoxFormatoInsertarGuion Is Nothing) Then Return
        ' Mirror of the underscore rule, so at most one of the two separators stays checked.
        If (Me.checkBoxFormatoInsertarSubrayado.IsChecked) Then Me.checkBoxFormatoInsertarSubrayado.IsChecked = False
        OnValueChanged()
        e.Handled = True
    End Sub
    Private Sub checkBoxFormatoInsertarGuion_Unchecked(sender As Object, e As RoutedEventArgs) Handles checkBoxFormatoInsertarGuion.Unchecked
        If (Me.checkBoxFormatoInsertarGuion Is Nothing) Then Return
        OnValueChanged()
        e.Handled = True
    End Sub
    Private Sub textBoxNumeroIntervalo_TextChanged(sender As Object, e As TextChangedEventArgs) Handles textBoxNumeroIntervalo.TextChanged
        If (Me.textBoxNumeroIntervalo Is Nothing) Then Return
        OnValueChanged()
        e.Handled = True
    End Sub
#End Region
#Region "Propiedades de un UserControl"
    ''' <summary>
    ''' The text passes through unchanged and no numeric check is made here. Assigning the text the
    ''' box already holds raises no TextChanged.
    ''' </summary>
    Public Property ZNumeroDeSecuencia As String
        Get
            Return textBoxNumeroDeSecuencia.Text
        End Get
        Set(ZNewValor As String)
            textBoxNumeroDeSecuencia.Text = ZNewValor
        End Set
    End Property
    ''' <summary>
    ''' Nullable because CheckBox.IsChecked is; Nothing stands for the indeterminate state.
    ''' </summary>
    Public Property ZcheckBoxConservarNumeroSecuencia() As Nullable(Of Boolean)
        Get
            Return checkBoxConservarNumeroSecuencia.IsChecked
        End Get
        Set(value As Nullable(Of Boolean))
            checkBoxConservarNumeroSecuencia.IsChecked = value
        End Set
    End Property
    Public Property ZcheckBoxFormatoInsertarSubrayado() As Nullable(Of Boolean)
        Get
            Return checkBoxFormatoInsertarSubrayado.IsChecked
        End Get
        Set(value As Nullable(Of Boolean))
            checkBoxFormatoInsertarSubrayado.IsChecked = value
        End Set
    End Property
    Public Property ZcheckBoxFormatoInsertarGuion() As Nullable(Of Boolean)
        Get
            Return checkBoxFormatoInsertarGuion.IsChecked
        End Get
        Set(value As Nullable(Of Boolean))
            checkBoxFormatoInsertarGuion.IsChecked = value
        End Set
    End Property
    Public Property ZNumeroIntervalo As String
        Get
            Return textBoxNumeroIntervalo.Text
        End Get
        Set(value As String)
            textBoxNumeroIntervalo.Text = value
        End Set
    End Property
#End Region
#Region "Implementación para la grabación de los campos en los ControlesUState"
    ''' <summary>
    ''' Encapsular todos los estados del control en una sola propiedad, para luego grabar esta única propiedad en el registro del sistema
    ''' </summary>
    Public Property Memento() As AjustesDeFormatoMemento
        Get 'Recuperamos los datos desde los controles
            ' The key comes from the declaring type of this getter, which is UC_AjustesDeFormato,
            ' so it matches the section the loader reads. The .Value calls need each box to be
            ' True or False: an indeterminate box makes them throw InvalidOperationException.
            Return New AjustesDeFormatoMemento() With {
                .ClaveMemento = MethodBase.GetCurrentMethod().DeclaringType.Name,
                .NumeroDeSecuencia = Me.ZNumeroDeSecuencia,
                .ConservarNumeroSecuencia = Me.ZcheckBoxConservarNumeroSecuencia.Value,
                .InsertarSubrayado = Me.ZcheckBoxFormatoInsertarSubrayado.Value,
                .InsertarGuion = Me.ZcheckBoxFormatoInsertarGuion.Value,
                .NumeroIntervalo = Me.ZNumeroIntervalo
            }
        End Get
        Set(value As AjustesDeFormatoMemento)
            ' A Nothing snapshot leaves the controls untouched.
            If (value Is Nothing) Then Return
            Me.ZNumeroDeSecuencia = value.NumeroDeSecuencia
            Me.ZcheckBoxConservarNumeroSecuencia = value.ConservarNumeroSecuencia
            ' Underscore is applied before hyphen. If a snapshot has both True, setting hyphen
            ' runs its Checked handler, which unchecks underscore, so the panel ends with
            ' underscore False and hyphen True. Each value that changes also raises ZValueChanged.
            Me.ZcheckBoxFormatoInsertarSubrayado = value.InsertarSubrayado
            Me.ZcheckBoxFormatoInsertarGuion = value.InsertarGuion
            Me.ZNumeroIntervalo = value.NumeroIntervalo
        End Set
    End Property

#Region "Caretaker"
    ''' <summary>
    ''' Reading goes to the INI file every time and writing saves at once; no copy is cached in
    ''' memory.
    ''' </summary>
    Public Property CaretakerMemento() As AjustesDeFormatoMemento
        Get
            Return AuxKaretakerRecuperarMemento()
        End Get
        Set(value As AjustesDeFormatoMemento)
            AuxKaretakerGuardarMemento(value)
        End Set
    End Property
    ''' <summary>
    ''' This class never calls this itself, so the host decides when the panel state is saved.
    ''' </summary>
    Public Sub CaretakerGuardarMemento()
        Me.CaretakerMemento = Me.Memento
    End Sub
    ''' <summary>
    ''' Loads the stored values, or the fallbacks the loader passes, and pushes them into the
    ''' controls through the Memento setter.
    ''' </summary>
    Public Sub CaretakerRestaurarMemento()
        Me.Memento = Me.CaretakerMemento
    End Sub
    ' ********************************************+***************************
    ''' <summary>
    ''' Guardamos, de forma persistente, el estado actual del control en Memento
    ''' </summary>
    Private Sub AuxKaretakerGuardarMemento(paramMemento As AjustesDeFormatoMemento)
        ' A Nothing snapshot writes nothing and raises no error.
        If (paramMemento Is Nothing) Then Return
        Try
            ' Module.Name is the file name of the module holding this code, so for a module file
            ' Demo.dll the name given to IniFile is Demo.
            Dim NombreArchivoIni As String = Path.GetFileNameWithoutExtension(MethodBase.GetCurrentMethod().Module.Name)
            ' Saving writes under the snapshot's own key, while loading always reads the
            ' class-name section. So only snapshots keyed with the class name are read back, as
            ' those from the Memento getter and the reset handler are.
            Dim nombreSeccionIni As String = paramMemento.ClaveMemento
            Using oIniFile As New IniFile(NombreArchivoIni)
                oIniFile.WriteValue(nombreSeccionIni, "NumeroDeSecuencia", paramMemento.NumeroDeSecuencia)
                oIniFile.WriteValue(nombreSeccionIni, "ConservarNumeroSecuencia", paramMemento.ConservarNumeroSecuencia)
                oIniFile.WriteValue(nombreSeccionIni, "FormatoInsertarSubrayado", paramMemento.InsertarSubrayado)
                oIniFile.WriteValue(nombreSeccionIni, "FormatoInsertarGuion", paramMemento.InsertarGuion)
                oIniFile.WriteValue(nombreSeccionIni, "NumeroIntervalo", paramMemento.NumeroIntervalo)
                oIniFile.Flush()
            End Using
        Catch ex As Exception
            ' Builds a multi-line report, framed by ---- and / Eof lines, with the local time, the
            ' module, class and method names, and the exception's type and message.
            Dim strMensaje As String
            Using outputStrEx As New StringWriter(CultureInfo.CurrentCulture)
                outputStrEx.WriteLine("----")
                outputStrEx.WriteLine("{0,-16} [{1}]", "Fecha local ", DateTime.Now.ToString("F", CultureInfo.CurrentCulture))
                outputStrEx.WriteLine("ERROR {0} > {1} > {2}", MethodBase.GetCurrentMethod().Module.Name, MethodBase.GetCurrentMethod().DeclaringType.Name, MethodBase.GetCurrentMethod().Name)
                outputStrEx.WriteLine("Problema en la GRABACION de los datos guardados en INI.")
                outputStrEx.WriteLine("El nombre de la clase: [{0}]", MethodBase.GetCurrentMethod().DeclaringType.Name)
                outputStrEx.WriteLine("es un combo personalizado que necesita guardar y recuperar el estos que tenia al cerrar la ventana que lo contiene")
                outputStrEx.WriteLine("Error no previsto.")
                outputStrEx.WriteLine("Mensaje de error del sistema:")
                If (ex Is Nothing) Then
                    outputStrEx.WriteLine("Problema, el valor de la excepción recibida es Null")
                Else
                    If (ex.GetType Is Nothing) Then
                        outputStrEx.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
                    Else
                        outputStrEx.WriteLine("GetType: [{0}]", ex.GetType().ToString())
                    End If
                    outputStrEx.WriteLine("Message: [{0}]", ex.Message)
                End If
                outputStrEx.WriteLine("/ Eof")
                outputStrEx.Flush()
                strMensaje = outputStrEx.ToString()
            End Using
            ' The report is logged and then rethrown as a new Exception that keeps the original as
            ' InnerException, so the caller still sees the failure.
            My.Application.WriteEntryError(strMensaje)
            Throw New Exception(strMensaje, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Recuperamos, la última vez guardado de forma persistente, el estado actual del control en Memento
    ''' </summary>
    Private Function AuxKaretakerRecuperarMemento() As AjustesDeFormatoMemento
        Try
            Dim NombreArchivoIni As String = Path.GetFileNameWithoutExtension(MethodBase.GetCurrentMethod().Module.Name)
            ' Here the declaring type is UC_AjustesDeFormato, so the section is fixed to the class
            ' name whatever key a saved snapshot carried.
            Dim nombreSeccionIni As String = MethodBase.GetCurrentMethod().DeclaringType.Name
            ' Starts from the constructor defaults, but each field is overwritten below.
            Dim objMemento As New AjustesDeFormatoMemento
            Using oIniFile As New IniFile(NombreArchivoIni)
                objMemento.ClaveMemento = nombreSeccionIni
                ' The third arguments are the fallbacks passed to IniFile: 001, False, False,
                ' False and 1. They differ from the constructor defaults, which set
                ' ConservarNumeroSecuencia and InsertarSubrayado to True.
                objMemento.NumeroDeSecuencia = oIniFile.GetString(nombreSeccionIni, "NumeroDeSecuencia", "001")
                objMemento.ConservarNumeroSecuencia = oIniFile.GetBoolean(nombreSeccionIni, "ConservarNumeroSecuencia", False)
                objMemento.InsertarSubrayado = oIniFile.GetBoolean(nombreSeccionIni, "FormatoInsertarSubrayado", False)
                objMemento.InsertarGuion = oIniFile.GetBoolean(nombreSeccionIni, "FormatoInsertarGuion", False)
                objMemento.NumeroIntervalo = oIniFile.GetString(nombreSeccionIni, "NumeroIntervalo", "1")
            End Using
            Return objMemento
        Catch ex As Exception
            Dim strMensaje As String
            Using outputStrEx As New StringWriter(CultureInfo.CurrentCulture)
                outputStrEx.WriteLine("----")
                outputStrEx.WriteLine("{0,-16} [{1}]", "Fecha local ", DateTime.Now.ToString("F", CultureInfo.CurrentCulture))
                outputStrEx.WriteLine("ERROR {0} > {1} > {2}", MethodBase.GetCurrentMethod().Module.Name, MethodBase.GetCurrentMethod().DeclaringType.Name, MethodBase.GetCurrentMethod().Name)
                outputStrEx.WriteLine("Problema en la LECTURA de los datos guardados en INI.")
                outputStrEx.WriteLine("El nombre de la clase: [{0}]", MethodBase.GetCurrentMethod().DeclaringType.Name)
                outputStrEx.WriteLine("es un combo personalizado que necesita guardar y recuperar el estos que tenia al cerrar la ventana que lo contiene")
                outputStrEx.WriteLine("Error no previsto.")
                outputStrEx.WriteLine("Mensaje de error del sistema:")
                If (ex Is Nothing) Then
                    outputStrEx.WriteLine("Problema, el valor de la excepción recibida es Null")
                Else
                    If (ex.GetType Is Nothing) Then
                        outputStrEx.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
                    Else
                        outputStrEx.WriteLine("GetType: [{0}]", ex.GetType().ToString())
                    End If
                    outputStrEx.WriteLine("Message: [{0}]", ex.Message)
                End If
                outputStrEx.WriteLine("/ Eof")
                outputStrEx.Flush()
                strMensaje = outputStrEx.ToString()
            End Using
            ' Takes the same log-and-rethrow path as saving, so a read failure during Initialized
            ' propagates out of control initialization.
            My.Application.WriteEntryError(strMensaje)
            Throw New Exception(strMensaje, ex)
        End Try
    End Function
#End Region
#End Region
#Region "Gestion de Controles"
    ''' <summary>
    ''' Puts the constructor defaults into the controls and saves them at once, so they are what the
    ''' next load returns. The defaults are sequence 001, keep-sequence and underscore checked,
    ''' hyphen unchecked and interval 1.
    ''' </summary>
    Private Sub ButtonSituacionInicial_Click(sender As Object, e As RoutedEventArgs)
        Dim auxObjeto = New AjustesDeFormatoMemento
        Me.ZNumeroDeSecuencia = auxObjeto.NumeroDeSecuencia
        Me.ZcheckBoxConservarNumeroSecuencia = auxObjeto.ConservarNumeroSecuencia
        Me.ZcheckBoxFormatoInsertarSubrayado = auxObjeto.InsertarSubrayado
        Me.ZcheckBoxFormatoInsertarGuion = auxObjeto.InsertarGuion
        Me.ZNumeroIntervalo = auxObjeto.NumeroIntervalo
        ' The key is set to the class name so the save lands in the section that loading reads.
        auxObjeto.ClaveMemento = MethodBase.GetCurrentMethod().DeclaringType.Name
        AuxKaretakerGuardarMemento(auxObjeto)
    End Sub
#End Region

End Class
''' <summary>
''' Carries the panel state between the control and the INI store. Its two string setters never
''' store null or blank text, but ClaveMemento has no such guard.
''' </summary>
Public Class AjustesDeFormatoMemento
    Public Property ClaveMemento As String
    Private campoNumeroDeSecuencia As String
    Public Property NumeroDeSecuencia As String
        Get
            Return campoNumeroDeSecuencia
        End Get
        Set(value As String)
            ' Null, empty or whitespace becomes 001. Any other text, even non-numeric, is kept as
            ' given, and leading zeros survive because the value stays a string.
            If (String.IsNullOrWhiteSpace(value)) Then value = "001"
            campoNumeroDeSecuencia = value
        End Set
    End Property
    Public Property ConservarNumeroSecuencia As Boolean

    Public Property InsertarSubrayado As Boolean

    Public Property InsertarGuion As Boolean
    Private campoNumeroIntervalo As String
    Public Property NumeroIntervalo As String
        Get
            Return campoNumeroIntervalo
        End Get
        Set(value As String)
            ' A blank or whitespace interval becomes "1", the value Reset and the INI default use.
            If (String.IsNullOrWhiteSpace(value)) Then value = "1"
            campoNumeroIntervalo = value
        End Set
    End Property
    ''' <summary>
    ''' Each new instance goes through Reset, so CreateNew and the reset handler start from the same
    ''' values.
    ''' </summary>
    Public Sub New()
        Reset()
    End Sub

    Public Shared Function CreateNew() As AjustesDeFormatoMemento
        Return New AjustesDeFormatoMemento
    End Function
    Public Sub Reset()
        Me.ClaveMemento = String.Empty
        Me.NumeroDeSecuencia = "001"
        ' These defaults apply only to new instances; the INI loader passes its own fallback
        ' values for the same fields.
        Me.ConservarNumeroSecuencia = True
        Me.InsertarSubrayado = True
        Me.InsertarGuion = False
        Me.NumeroIntervalo = "1"
    End Sub
End Class
