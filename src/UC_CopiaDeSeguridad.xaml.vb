' A WPF user control that holds a backup on/off flag and a target directory as dependency
' properties, kept in step both ways with an inner checkbox and an inner text box. Each change
' coming from those inner controls writes back to the dependency property and raises the bubbling
' ZValueChanged routed event. The Memento property takes or applies a snapshot of both values. The
' Caretaker members write that snapshot to an INI file and read it back. The control restores its
' saved state on Initialized, but saving happens only when a caller invokes
' CaretakerGuardarMemento.
Imports System.IO
Imports System.Windows
Imports System.Windows.Controls
Imports Dll_Wpf_UC_Libreria_2020.Util.Ini
Public Class UC_CopiaDeSeguridad

    Public Sub New()

        ' Esta llamada es exigida por el diseñador.
        InitializeComponent()

        ' Agregue cualquier inicialización después de la llamada a InitializeComponent().

    End Sub

    ''' <summary>
    ''' Restoring reads the INI file, so a read failure surfaces here as the wrapped exception
    ''' thrown by AuxKaretakerRecuperarMemento.
    ''' </summary>
    Private Sub UC_CopiaDeSeguridad_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized
        Me.CaretakerRestaurarMemento()
    End Sub

#Region "Eventos"


    ''' <summary>
    ''' Registered as bubbling so an ancestor can listen once for changes to either value. The
    ''' custom RaiseEvent block is empty, so the event is only ever raised through OnValueChanged.
    ''' </summary>
    Private Shared ReadOnly ZValueChangedEventArgs As RoutedEvent = EventManager.RegisterRoutedEvent("ZValueChanged", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(UC_CopiaDeSeguridad))
    Public Custom Event ZValueChanged As RoutedEventHandler
        AddHandler(ByVal value As RoutedEventHandler)
            Me.AddHandler(ZValueChangedEventArgs, value)
        End AddHandler
        RemoveHandler(ByVal value As RoutedEventHandler)
            Me.RemoveHandler(ZValueChangedEventArgs, value)
        End RemoveHandler
        RaiseEvent(ByVal sender As System.Object, ByVal e As System.EventArgs)
        End RaiseEvent
    End Event
    ''' <summary>
    ''' Called from each inner-control change handler below, after the dependency property has
    ''' already been updated, so listeners read the new value.
    ''' </summary>
    Protected Sub OnValueChanged()
        Me.RaiseEvent(New RoutedEventArgs(ZValueChangedEventArgs))

    End Sub
#End Region

#Region "ZX_NombreDirectorioDondeSeHaceLaCopia"
    Public Property ZDirectorioDondeSeHaceLaCopia As String
        Get
            ' Convert.ToString turns a Nothing value into an empty string, so the getter never
            ' returns Nothing.
            Return Convert.ToString(GetValue(ZDirectorioDondeSeHaceLaCopiaProperty))
        End Get
        Set(ByVal value As String)
            SetValue(ZDirectorioDondeSeHaceLaCopiaProperty, value)
        End Set
    End Property
    Public Shared ReadOnly ZDirectorioDondeSeHaceLaCopiaProperty As DependencyProperty = DependencyProperty.Register("ZDirectorioDondeSeHaceLaCopia",
                                                                                                                     GetType(String),
                                                                                                                     GetType(UC_CopiaDeSeguridad),
                                                                                                                     New PropertyMetadata(String.Empty, AddressOf OnZDirectorioDondeSeHaceLaCopiaPropertyChanged))
    ''' <summary>
    ''' WPF only calls this when the value really changes. That ends the round trip text box →
    ''' property → text box after one pass.
    ''' </summary>
    Private Shared Sub OnZDirectorioDondeSeHaceLaCopiaPropertyChanged(target As DependencyObject, e As DependencyPropertyChangedEventArgs)
        Dim controlCopiaDeSeguridad = TryCast(target, UC_CopiaDeSeguridad)
        controlCopiaDeSeguridad.TextBoxNombreDirectorioDondeSeHaceLaCopia.ZText = Convert.ToString(e.NewValue)
    End Sub
    ''' <summary>
    ''' Copies the user's text into the property. If the text already equals the property, WPF skips
    ''' the change callback, so the text box is not written again.
    ''' </summary>
    Private Sub TextBoxNombreDirectorioDondeSeHaceLaCopia_ZTextChanged(sender As Object, e As RoutedEventArgs) Handles TextBoxNombreDirectorioDondeSeHaceLaCopia.ZTextChanged
        Me.ZDirectorioDondeSeHaceLaCopia = Me.TextBoxNombreDirectorioDondeSeHaceLaCopia.ZText
        OnValueChanged()
    End Sub
#End Region

#Region "ZX_checkBoxCopiarNombre"

    ''' <summary>
    ''' Convert.ToBoolean maps a stored Nothing to False, so this getter always returns a Nullable
    ''' that has a value, even after Nothing is assigned.
    ''' </summary>
    Public Property ZCheckBoxHacerCopiasDeSeguridad As Boolean?
        Get
            Return New Boolean?(Convert.ToBoolean(GetValue(ZCheckBoxHacerCopiasDeSeguridadProperty)))
        End Get
        Set(ByVal value As Boolean?)
            SetValue(ZCheckBoxHacerCopiasDeSeguridadProperty, value)
        End Set
    End Property
    Public Shared ReadOnly ZCheckBoxHacerCopiasDeSeguridadProperty As DependencyProperty = DependencyProperty.Register("ZCheckBoxHacerCopiasDeSeguridad",
                                                                                                         GetType(Boolean?),
                                                                                                         GetType(UC_CopiaDeSeguridad),
                                                                                                         New PropertyMetadata(CType(False, Boolean?), AddressOf OnZCheckBoxHacerCopiasDeSeguridadChanged))
    Private Shared Sub OnZCheckBoxHacerCopiasDeSeguridadChanged(target As DependencyObject, e As DependencyPropertyChangedEventArgs)
        Dim controlCopiaDeSeguridad = TryCast(target, UC_CopiaDeSeguridad)
        ' Setting IsChecked to True or False raises Checked or Unchecked. Programmatic sets and
        ' memento restores therefore also run the handlers below and raise ZValueChanged. A
        ' Nothing value makes the box indeterminate, which neither handler covers.
        controlCopiaDeSeguridad.CheckBoxHacerCopiasDeSeguridad.IsChecked = CType(e.NewValue, Boolean?)
    End Sub
    Private Sub CheckBoxHacerCopiasDeSeguridad_Checked(sender As Object, e As RoutedEventArgs) Handles CheckBoxHacerCopiasDeSeguridad.Checked
        Me.ZCheckBoxHacerCopiasDeSeguridad = True
        OnValueChanged()
        ' Marks the checkbox's own routed event as handled so ordinary ancestor handlers do not
        ' see it; containers are told through ZValueChanged instead.
        e.Handled = True
    End Sub
    Private Sub CheckBoxHacerCopiasDeSeguridad_Unchecked(sender As Object, e As RoutedEventArgs) Handles CheckBoxHacerCopiasDeSeguridad.Unchecked
        Me.ZCheckBoxHacerCopiasDeSeguridad = False
        OnValueChanged()
        e.Handled = True
    End Sub
#End Region

#Region "IGuardarMemento"
    Public Property Memento As CopiaDeSeguridadMemento
        Get
            ' The key is the declaring class name, and the INI writer uses it as the section name.
            ' Calling .Value cannot throw, because the getter always wraps a Boolean.
            Return New CopiaDeSeguridadMemento With {.ClaveMemento = System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.Name,
                                                     .CheckBoxHacerCopiasDeSeguridad = Me.ZCheckBoxHacerCopiasDeSeguridad.Value,
                                                     .DirectorioDondeSeHaceLaCopia = Me.ZDirectorioDondeSeHaceLaCopia}
        End Get
        Set(value As CopiaDeSeguridadMemento)
            ' A Nothing memento leaves both values as they are.
            If value Is Nothing Then Return

            ' Each assignment goes through the property-changed callbacks. The inner checkbox and
            ' text box are updated, and the checkbox change raises ZValueChanged again.
            Me.ZCheckBoxHacerCopiasDeSeguridad = value.CheckBoxHacerCopiasDeSeguridad
            Me.ZDirectorioDondeSeHaceLaCopia = value.DirectorioDondeSeHaceLaCopia

        End Set
    End Property


    ''' <summary>
    ''' Writes the snapshot to an INI file named after this code's module without its extension, for
    ''' example module "Lib.dll" gives "Lib". The section is the memento's ClaveMemento, and the key
    ''' names must match the ones the reader uses.
    ''' </summary>
    Private Sub AuxKaretakerGuardarMemento(ByVal paramCopiaDeSeguridadMemento As CopiaDeSeguridadMemento)

        If paramCopiaDeSeguridadMemento Is Nothing Then Exit Sub
        Try

            Dim valorNombreSeccion = paramCopiaDeSeguridadMemento.ClaveMemento
            Dim valorNombreArchivo = System.IO.Path.GetFileNameWithoutExtension(System.Reflection.MethodInfo.GetCurrentMethod.Module.Name)
            Using archivoIniFile As New IniFile(valorNombreArchivo)
                archivoIniFile.WriteValue(valorNombreSeccion, "CheckBoxCopiarNombre", paramCopiaDeSeguridadMemento.CheckBoxHacerCopiasDeSeguridad)
                archivoIniFile.WriteValue(valorNombreSeccion, "DirectorioDondeSeHaceLaCopia", paramCopiaDeSeguridadMemento.DirectorioDondeSeHaceLaCopia)
                ' Flushes before the Using block disposes the file object, so both written values
                ' are pushed out.
                archivoIniFile.Flush()
            End Using
        Catch ex As Exception
            Dim error_message As String
            Using sw As New StringWriter(Globalization.CultureInfo.CurrentCulture)
                sw.WriteLine("----")
                sw.WriteLine("{0,-16} [{1}]", "Fecha local ", DateTime.Now.ToString("F", Globalization.CultureInfo.CurrentCulture))
                sw.WriteLine("ERROR {0} > {1} > {2}", System.Reflection.MethodInfo.GetCurrentMethod.Module.Name, System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.Name, System.Reflection.MethodInfo.GetCurrentMethod.Name)
                sw.WriteLine("Problema en la GRABACION de los datos guardados en INI.")
                sw.WriteLine("El nombre de la clase: [{0}]", System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.Name)
                sw.WriteLine("es un combo personalizado que necesita guardar y recuperar el estos que tenia al cerrar la ventana que lo contiene")
                sw.WriteLine("Error no previsto.")
                sw.WriteLine("Mensaje de error del sistema:")
                If ex Is Nothing Then
                    sw.WriteLine("Problema, el valor de la excepción recibida es Null")
                Else
                    If ex.[GetType]() Is Nothing Then
                        sw.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
                    Else
                        sw.WriteLine("GetType: [{0}]", ex.[GetType]().ToString())
                    End If

                    sw.WriteLine("Message: [{0}]", ex.Message)
                End If
                sw.WriteLine("/ Eof")
                sw.Flush()
                error_message = sw.ToString()
            End Using

            My.Application.WriteEntryError(error_message)
            ' The new exception's message is the whole report text, so whatever displays it shows
            ' the full log entry.
            Throw New Exception(error_message, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Mirrors the writer but always uses the class name as the section. The two match when the
    ''' saved memento came from the Memento getter. Missing keys fall back to False and an empty
    ''' string.
    ''' </summary>
    Private Function AuxKaretakerRecuperarMemento() As CopiaDeSeguridadMemento

        Try
            Dim valorArchivo = System.IO.Path.GetFileNameWithoutExtension(System.Reflection.MethodInfo.GetCurrentMethod.Module.Name)
            Dim valorSection = System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.Name
            ' A fresh memento is built, so on success the result is never Nothing.
            Dim resultado = New CopiaDeSeguridadMemento()
            Using iniFile As New IniFile(valorArchivo)
                resultado.ClaveMemento = valorSection
                resultado.CheckBoxHacerCopiasDeSeguridad = iniFile.GetBoolean(valorSection, "CheckBoxCopiarNombre", False)
                resultado.DirectorioDondeSeHaceLaCopia = iniFile.GetString(valorSection, "DirectorioDondeSeHaceLaCopia", String.Empty)
            End Using

            Return resultado

        Catch ex As Exception
            Dim error_message As String
            Using sw As New StringWriter(Globalization.CultureInfo.CurrentCulture)
                sw.WriteLine("----")
                sw.WriteLine("{0,-16} [{1}]", "Fecha local ", DateTime.Now.ToString("F", Globalization.CultureInfo.CurrentCulture))
                sw.WriteLine("ERROR {0} > {1} > {2}", System.Reflection.MethodInfo.GetCurrentMethod.Module.Name, System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.Name, System.Reflection.MethodInfo.GetCurrentMethod.Name)
                sw.WriteLine("Problema en la LECTURA de los datos guardados en INI.")
                sw.WriteLine("El nombre de la clase: [{0}]", System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.Name)
                sw.WriteLine("es un combo personalizado que necesita guardar y recuperar el estos que tenia al cerrar la ventana que lo contiene")
                sw.WriteLine("Error no previsto.")
                sw.WriteLine("Mensaje de error del sistema:")
                If ex Is Nothing Then
                    sw.WriteLine("Problema, el valor de la excepción recibida es Null")
                Else
                    If ex.[GetType]() Is Nothing Then
                        sw.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
                    Else
                        sw.WriteLine("GetType: [{0}]", ex.[GetType]().ToString())
                    End If

                    sw.WriteLine("Message: [{0}]", ex.Message)
                End If
                sw.WriteLine("/ Eof")
                sw.Flush()
                error_message = sw.ToString()
            End Using

            My.Application.WriteEntryError(error_message)
            Throw New Exception(error_message, ex)
        End Try
    End Function

    ''' <summary>
    ''' There is no caching: each get reads the INI file again, and each set writes it immediately,
    ''' so repeated access means repeated file I/O.
    ''' </summary>
    Public Property CaretakerMemento As CopiaDeSeguridadMemento
        Get
            Return Me.AuxKaretakerRecuperarMemento

        End Get
        Set(value As CopiaDeSeguridadMemento)
            Me.AuxKaretakerGuardarMemento(value)
        End Set
    End Property

    ''' <summary>
    ''' Takes a snapshot of the current flag and directory and writes it to the INI file.
    ''' </summary>
    Public Sub CaretakerGuardarMemento()
        Me.CaretakerMemento = Memento
    End Sub

    ''' <summary>
    ''' Reads the file and applies it. A successful read always returns an object, so the Nothing
    ''' guard in the Memento setter is not reached through this path.
    ''' </summary>
    Public Sub CaretakerRestaurarMemento()
        Me.Memento = CaretakerMemento
    End Sub
#End Region

End Class
