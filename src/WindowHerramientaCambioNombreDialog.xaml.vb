' Hosts the rename control ControlHerramientaCambioNombre in a dialog window. It routes the
' window's close, accept and help commands to that control or to Close. It restores and saves
' window placement in an INI file named after the module, using a section named after this class.
' Loading happens on Initialized. On Closing, the control's AccionesClosing runs first and the
' placement is saved afterwards. ZColeccionObservableOfItemUnaImagen lets callers pass the image
' collection into the control and read it back.
Imports H_RenameImagenes2021.ModelView
Imports H_RenameImagenes2021.LayerModelo
Imports System.ComponentModel
Imports System.IO
Imports System.Reflection
Imports System.Windows
Imports System.Windows.Controls.Primitives
Imports System.Windows.Input

''' <summary>
''' Logica de interaccion para WindowHerramientaCambioNombreDialog.xaml
''' </summary>
Public Class WindowHerramientaCambioNombreDialog
    ''' <summary>
    ''' Fallback collection, returned whenever the control is absent or holds no items.
    ''' </summary>
    Private campoColeccionObservableOfItemUnaImagen As New LayerModelo.ColeccionObservableOfItemUnaImagen
    Private Sub BotonCloseCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        AccionCancelar()
        e.Handled = True
    End Sub
    Private Sub BotonAceptarCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        ' The control's own accept (backup, rename, log) raises ZBotonAceptarPulsado, which closes.
        ApplicationCommands.[New].Execute(Nothing, ControlHerramientaCambioNombre.ButtonAceptar)
        e.Handled = True
    End Sub
    ''' <summary>
    ''' Keeps the window's accept command enabled exactly when the control's own accept button is
    ''' enabled.
    ''' </summary>
    Private Sub BotonAceptarCmd_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        e.CanExecute = ControlHerramientaCambioNombre.ButtonAceptar.IsEnabled
        e.Handled = True
    End Sub
    Private Sub ControlHerramientaCambioNombre_ZBotonCancelarPulsado(sender As Object, e As RoutedEventArgs) Handles ControlHerramientaCambioNombre.ZBotonCancelarPulsado
        AccionCancelar()
        e.Handled = True
    End Sub
    Private Sub ControlHerramientaCambioNombre_ZBotonAceptarPulsado(sender As Object, e As RoutedEventArgs) Handles ControlHerramientaCambioNombre.ZBotonAceptarPulsado
        AccionAceptar()
        e.Handled = True
    End Sub

    Private Sub AccionAceptar()
        Me.Close()
    End Sub
    Private Sub AccionCancelar()
        Me.Close()
    End Sub
    Private Sub MainWindow_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized
        LeerDatosVentanaDeIni()
    End Sub

    ''' <summary>
    ''' The control's closing work runs before the placement is saved. Both run for every close path
    ''' here, because every path goes through Close.
    ''' </summary>
    Private Sub MainWindow_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        ControlHerramientaCambioNombre.AccionesClosing()
        GuardarDatosVentanaEnIni()
    End Sub

    ''' <summary>
    ''' Reads placement when the window initializes. Any INI failure is rethrown wrapped in an
    ''' Exception whose message prefixes the read context, with the original kept as InnerException.
    ''' </summary>
    Private Sub LeerDatosVentanaDeIni()
        Try
            Dim formName As String = System.IO.Path.GetFileNameWithoutExtension(MethodBase.GetCurrentMethod.Module.Name)
            Dim sectionName As String = MethodBase.GetCurrentMethod.DeclaringType.Name
            Using inif = New Dll_Wpf_UC_Libreria_2020.Util.Ini.IniFile(formName)
                ' A stored Left of 0 or less, including the default 0 when no INI entry exists,
                ' skips restoring position and size, so the XAML values stay. For example,
                ' Left=120 restores all four values.
                If inif.GetDouble(sectionName, "Left", 0) > 0 Then
                    ' With CenterOwner the owner decides the position, so only width and height
                    ' are applied.
                    If Not (WindowStartupLocation = WindowStartupLocation.CenterOwner) Then
                        Left = inif.GetDouble(sectionName, "Left", 0)
                        Top = inif.GetDouble(sectionName, "Top", 0)
                    End If
                    Width = inif.GetDouble(sectionName, "Width", 0)
                    Height = inif.GetDouble(sectionName, "Height", 0)
                End If
                Topmost = inif.GetBoolean(sectionName, "Topmost", False)
                ' The stored integer is assigned straight to the WindowState enum; Normal is the
                ' default when the key is absent.
                WindowState = inif.GetInt32(sectionName, "WindowState", WindowState.Normal)
            End Using
        Catch ex As Exception
            Using swUna As New StringWriter
                swUna.WriteLine("---")
                swUna.WriteLine("Ocurrió durante el proceso de Lectura de datos de 'INI' ")
                swUna.WriteLine(ex.Message)
                swUna.WriteLine(" /Eof")
                swUna.Flush()
                Throw New Exception(swUna.ToString, ex)
            End Using
        End Try
    End Sub
    Private Sub GuardarDatosVentanaEnIni()
        Try
            Dim formName As String = System.IO.Path.GetFileNameWithoutExtension(MethodBase.GetCurrentMethod.Module.Name)
            Dim sectionName As String = MethodBase.GetCurrentMethod.DeclaringType.Name
            Using inif = New Dll_Wpf_UC_Libreria_2020.Util.Ini.IniFile(formName)
                ' When maximized or minimized, RestoreBounds stores the normal-state rectangle, so
                ' the next start restores a usable size instead of the maximized one.
                If (Me.WindowState = WindowState.Normal) Then
                    inif.WriteValue(sectionName, "Left", Left)
                    inif.WriteValue(sectionName, "Top", Top)
                    inif.WriteValue(sectionName, "Width", Width)
                    inif.WriteValue(sectionName, "Height", Height)
                Else
                    inif.WriteValue(sectionName, "Left", RestoreBounds.Left)
                    inif.WriteValue(sectionName, "Top", RestoreBounds.Top)
                    inif.WriteValue(sectionName, "Width", RestoreBounds.Width)
                    inif.WriteValue(sectionName, "Height", RestoreBounds.Height)
                End If
                inif.WriteValue(sectionName, "Topmost", Topmost)
                ' WindowState is stored as its integer value, which matches how
                ' LeerDatosVentanaDeIni reads it back with GetInt32.
                inif.WriteValue(sectionName, "WindowState", CInt(WindowState))
                inif.Flush()
            End Using
        Catch ex As Exception
            Using swUna As New StringWriter
                swUna.WriteLine("---")
                swUna.WriteLine("Ocurrió durante el proceso de escritura de datos de 'INI' ")
                swUna.WriteLine(ex.Message)
                swUna.WriteLine(" /Eof")
                swUna.Flush()
                Throw New Exception(swUna.ToString, ex)
            End Using
        End Try

    End Sub
    Private Sub FileClose_Executed(ByVal sender As Object, ByVal e As ExecutedRoutedEventArgs)
        Me.Close()
        e.Handled = True
    End Sub
    ''' <summary>
    ''' Beeps, then shows a fixed help text in a modal WindowMuestraMensaje. The text describes
    ''' double-click copying the name into the third name part, and the context menu options F4 for
    ''' the viewer and Supr for removal.
    ''' </summary>
    Private Sub MenuAyudaContenidosCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Dim sonido = New Microsoft.VisualBasic.Devices.Audio()
        sonido.PlaySystemSound(System.Media.SystemSounds.Beep)
        Dim rutinaMsg As String
        Using swUna As New StringWriter
            swUna.WriteLine()
            swUna.WriteLine("Esta ventana se encarga de construir los nuevos nombres de los ficheros y de cambiarlos en el disco")
            swUna.WriteLine()
            swUna.WriteLine("Si haces doble click sobre un elemento se copia el texto del nombre en la tercera parte del nombre")
            swUna.WriteLine()
            swUna.WriteLine("Tiene un menu contextual que permite:")
            swUna.WriteLine("A) Mostrar la imagen en el visor de imágenes [Alternativa tecla F4]")
            swUna.WriteLine("B) Quitar la imagen de las imágenes que se van a tratar y cambiar el nombre [Alternativa [Supr]")
            swUna.WriteLine()
            swUna.Flush()
            rutinaMsg = swUna.ToString
        End Using
        Dim wdCabecera As New Dll_Wpf_UC_Libreria_2020.WindowMuestraMensaje With {.ZCabecera = "Ayuda", .ZMensaje = rutinaMsg}
        wdCabecera.ShowDialog()
        e.Handled = True
    End Sub
    Public Property ZColeccionObservableOfItemUnaImagen As LayerModelo.ColeccionObservableOfItemUnaImagen
        Get
            ' The getter prefers the control's collection when it has items and caches it in the
            ' field. If the control's collection is empty, the getter returns the last cached or
            ' assigned collection, so an emptied control does not overwrite it.
            If ControlHerramientaCambioNombre Is Nothing Then
                Return campoColeccionObservableOfItemUnaImagen
            Else
                If ControlHerramientaCambioNombre.ZColeccionObservableOfItemUnaImagen.Count = 0 Then
                    Return campoColeccionObservableOfItemUnaImagen
                Else
                    campoColeccionObservableOfItemUnaImagen = ControlHerramientaCambioNombre.ZColeccionObservableOfItemUnaImagen
                    Return campoColeccionObservableOfItemUnaImagen
                End If
            End If
        End Get
        Set(value As LayerModelo.ColeccionObservableOfItemUnaImagen)
            ' The setter writes the field and then the control, so it needs
            ' ControlHerramientaCambioNombre to exist already.
            campoColeccionObservableOfItemUnaImagen = value
            ControlHerramientaCambioNombre.ZColeccionObservableOfItemUnaImagen = value
        End Set
    End Property
End Class
