' Restores and saves the main window's placement, size, always-on-top flag and window state in an
' INI file. It also routes menu commands and clicks to the hosted Uc_02MainAplicacion control or
' to library helpers. The Initialized event reads the settings and Closing writes them back, each
' handling the window's own keys first and then asking the control to load or save its own; any
' failure on either path is rethrown, wrapped with a fixed heading. Most edit commands enable
' themselves from the control's coleccionObservable counts, so an empty list or an empty selection
' disables them. The thumbnail sort menus behave as two exclusive groups kept in step with the
' control's combo boxes, while help, tools and music entries hand off to library classes or open
' web pages through the shell.
Imports System.ComponentModel
Imports System.IO
Imports System.Reflection
Imports System.Windows.Controls
Imports Dll_Wpf_UC_Libreria_2020
Imports Dll_Wpf_UC_Libreria_2020.LayerAccesoDatos
Imports Dll_Wpf_UC_Libreria_2020.Util.Ini
Imports H_RenameImagenes2021.LayerModelo

Partial Public Class MainWindowTres
    Inherits Window

    ''' <summary>
    ''' InitializeComponent creates Uc_02MainAplicacion and the named menu items from the XAML.
    ''' Every handler below, and the settings read at initialization, depend on those fields
    ''' existing.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

#Region "Eventos generales de la ventana"
    ''' <summary>
    ''' Se realiza cuando la ventana ya está presentada
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub MainWindow_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized
        ' Reads the saved settings once the window is initialized, so size, position and Topmost
        ' are in place before first display; the wrapped exception built in LeerDatosVentanaDeIni
        ' is not caught here.
        LeerDatosVentanaDeIni()
    End Sub

    ''' <summary>
    ''' Evento que se ejecuta cuando se va a cerrar la ventana, 
    ''' No se cierra si le damos a (cancel=True)
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub MainWindow_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        ' Saves settings on every close, including the close started by MenuFicheroClose_Executed;
        ' e.Cancel is never set here, so saving never holds the window open.
        GuardarDatosVentanaEnIni()
    End Sub
#End Region '/FIN REGION EVENTOS GENERALES DE LA VENTANA

    Private Sub ButtonCancelar_Click(sender As Object, e As RoutedEventArgs) Handles ButtonCancelar.Click
        ' Only relays the request: the hosted control is asked to stop its current file load.
        Uc_02MainAplicacion.CancelarCarga()
    End Sub

#Region "Almacenar datos de preferencias"

    ''' <summary>
    ''' Leer valores almacenados en el fichero del disco
    ''' </summary>
    Private Sub LeerDatosVentanaDeIni()
        Try
            ' The INI file name is the running module's file name without its extension, e.g. a
            ' module named Sample.exe gives Sample; GuardarDatosVentanaEnIni derives it the same
            ' way, so reading and writing use one file.
            Dim nombreFichero As String = Path.GetFileNameWithoutExtension(MethodBase.GetCurrentMethod().Module.Name)
            ' The section is the declaring class name, MainWindowTres, so every key below, taken
            ' with NameOf, lives under that section in both the read and the write path.
            Dim nombreSeccion As String = MethodBase.GetCurrentMethod().DeclaringType.Name

            ' The IniFile is disposed at End Using, before the control's LeerDatosDeIni is called,
            ' so the window's values are always applied first.
            Using ficheroIni As New IniFile(nombreFichero)
                ' A missing Left key yields the default 0, and 0 or any negative value skips
                ' position and size, so the window keeps its XAML size; e.g. Left=120 restores all
                ' four values, while Left=0 restores none.
                If ficheroIni.GetDouble(nombreSeccion, NameOf(Left), 0) > 0 Then 'Si el valor de Left está informado, tb lo estará el resto
                    ' Only CenterOwner suppresses the stored position; any other startup location,
                    ' CenterScreen included, lets the stored Left and Top overwrite it.
                    If WindowStartupLocation <> WindowStartupLocation.CenterOwner Then
                        Left = ficheroIni.GetDouble(nombreSeccion, NameOf(Left), 0)
                        Top = ficheroIni.GetDouble(nombreSeccion, NameOf(Top), 0)
                    End If
                    ' Width and Height are applied even when the startup location keeps the stored
                    ' position from being used.
                    Width = ficheroIni.GetDouble(nombreSeccion, NameOf(Width), 0)
                    Height = ficheroIni.GetDouble(nombreSeccion, NameOf(Height), 0)
                End If
                ' Topmost and WindowState are read whether or not a position was stored; Topmost
                ' falls back to False when the key is missing.
                Topmost = ficheroIni.GetBoolean(nombreSeccion, NameOf(Topmost), False)
                ' The menu check mirrors the loaded Topmost, so
                ' MenuVentanaSiempreVisibleCmd_Executed, which copies the check back into Topmost,
                ' starts from the same value.
                MenuVentanaSiempreVisible.IsChecked = Topmost
                ' The integer is the enum value written with CInt in GuardarDatosVentanaEnIni,
                ' with Normal as the fallback, so the state the window closed in is the state it
                ' reopens in.
                WindowState = ficheroIni.GetInt32(nombreSeccion, NameOf(WindowState), WindowState.Normal)
            End Using
            '
            Uc_02MainAplicacion.LeerDatosDeIni()
        Catch ex As Exception
            ' Builds the text for a new exception: a '---' line, a fixed heading, the original
            ' message and a ' /Eof' line. The original stays as InnerException, so its stack trace
            ' is kept. Errors from the control's LeerDatosDeIni are wrapped the same way because
            ' that call sits inside the same Try.
            Using writer = New StringWriter
                writer.WriteLine("---")
                writer.WriteLine("Ocurrió durante el proceso de Lectura de datos de 'INI' ")
                writer.WriteLine(ex.Message)
                writer.WriteLine(" /Eof")
                writer.Flush()
                ' Throwing inside the Using still disposes the StringWriter; its text has already
                ' been taken by ToString.
                Throw New Exception(writer.ToString(), ex)
            End Using
        End Try
    End Sub

    ''' <summary>
    ''' Writes the same keys that LeerDatosVentanaDeIni reads, to the same file and section, then
    ''' lets the control save its own settings; it is called from the Closing handler.
    ''' </summary>
    Private Sub GuardarDatosVentanaEnIni()
        Try
            Dim nombreFichero As String = Path.GetFileNameWithoutExtension(MethodBase.GetCurrentMethod().Module.Name)
            Dim nombreSeccion As String = MethodBase.GetCurrentMethod().DeclaringType.Name

            Using ficheroIni As New IniFile(nombreFichero)
                ' De esta manera puede uno grabar un orden lógico en la escritura
                If Me.WindowState = WindowState.Normal Then
                    ' In the Normal state, the live Left, Top, Width and Height are the bounds to
                    ' restore, so they are stored directly.
                    ficheroIni.WriteValue(nombreSeccion, NameOf(Left), Left) 'Double
                    ficheroIni.WriteValue(nombreSeccion, NameOf(Top), Top) 'Double
                    ficheroIni.WriteValue(nombreSeccion, NameOf(Width), Width) 'Double
                    ficheroIni.WriteValue(nombreSeccion, NameOf(Height), Height) 'Double
                Else
                    ' When maximized or minimized, RestoreBounds holds the rectangle the window
                    ' returns to, so that rectangle is stored and later read back as Left, Top,
                    ' Width and Height; the WindowState key then re-applies the maximized or
                    ' minimized state.
                    ficheroIni.WriteValue(nombreSeccion, NameOf(Left), Me.RestoreBounds.Left) 'Double
                    ficheroIni.WriteValue(nombreSeccion, NameOf(Top), Me.RestoreBounds.Top) 'Double
                    ficheroIni.WriteValue(nombreSeccion, NameOf(Width), Me.RestoreBounds.Width) 'Double
                    ficheroIni.WriteValue(nombreSeccion, NameOf(Height), Me.RestoreBounds.Height) 'Double
                End If

                ' Written in every window state, so the next read always finds a Topmost value.
                ficheroIni.WriteValue(nombreSeccion, NameOf(Topmost), Topmost) 'Boolean
                ' Stored as the enum's integer because LeerDatosVentanaDeIni reads it back with
                ' GetInt32.
                ficheroIni.WriteValue(nombreSeccion, NameOf(WindowState), CInt(WindowState))
                ' Flushed explicitly before the IniFile is disposed and before the control's
                ' GuardarDatosEnIni runs.
                ficheroIni.Flush()
            End Using
            '
            Uc_02MainAplicacion.GuardarDatosEnIni()
        Catch ex As Exception
            ' Same wrapping as in the read path, with a heading that names the write; failures
            ' from the control's GuardarDatosEnIni are wrapped too, since that call sits inside
            ' this Try.
            Using writer = New StringWriter
                writer.WriteLine("---")
                writer.WriteLine("Ocurrió durante el proceso de escritura de datos de 'INI' ")
                writer.WriteLine(ex.Message)
                writer.WriteLine(" /Eof")
                writer.Flush()
                Throw New Exception(writer.ToString(), ex)
            End Using
        End Try
    End Sub

#End Region '/Region "Almacenar datos de preferencias"

#Region "Manejador de los elemntos de menú CanExecuted .. "
    ''' <summary>
    ''' Enables its commands unconditionally; setting Handled stops the query from routing on to
    ''' other bindings.
    ''' </summary>
    Private Sub OpcionMenuSiempreSeEjecutaCmd_CanExecute(sender As Object, e As System.Windows.Input.CanExecuteRoutedEventArgs)
        e.CanExecute = True
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Returns True for every query, exactly as OpcionMenuSiempreSeEjecutaCmd_CanExecute does.
    ''' </summary>
    Private Sub OpcionMenuDebeHaberAlgunTextoEnElTextBox_CanExecute(sender As Object, e As System.Windows.Input.CanExecuteRoutedEventArgs)
        e.CanExecute = True
        e.Handled = True
    End Sub

#End Region '/FIN REGION Manejador de los elemntos de menú CanExecuted .. "

#Region "Acciones Elementos de Menú Archivo "
    ''' <summary>
    ''' New is delegated to the control's AccionDeMenuNuevo; Handled ends routing so no outer
    ''' binding runs as well.
    ''' </summary>
    Private Sub MenuFicheroNewCmd_Executed(sender As Object, e As System.Windows.Input.ExecutedRoutedEventArgs)
        Uc_02MainAplicacion.AccionDeMenuNuevo()
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Open shows the control's file search dialog.
    ''' </summary>
    Private Sub MenuFicheroOpenCmd_Executed(sender As Object, e As System.Windows.Input.ExecutedRoutedEventArgs)
        Uc_02MainAplicacion.ZOpenBusquedaFicherosDialog()
        e.Handled = True
    End Sub

    Private Sub MenuFicheroPrintCmd_Executed(sender As Object, e As System.Windows.Input.ExecutedRoutedEventArgs)
        Throw New NotImplementedException("MenuFicheroPrintCmd_Executed")
    End Sub

    Private Sub MenuFicheroEnviarEmailCmd_Executed(sender As Object, e As System.Windows.Input.ExecutedRoutedEventArgs)
        Throw New NotImplementedException("MenuFicheroEnviarEmailCmd_Executed")
    End Sub

    ''' <summary>
    ''' Me.Close raises Closing, so the settings save in GuardarDatosVentanaEnIni also runs on this
    ''' path.
    ''' </summary>
    Private Sub MenuFicheroClose_Executed(sender As Object, e As System.Windows.Input.ExecutedRoutedEventArgs)
        Me.Close()
        e.Handled = True
    End Sub
#End Region '/FIN Acciones Elementos de Menú Archivo

#Region "Acciones Elementos de Menú Ventana "
    ''' <summary>
    ''' Copies the menu item's check state into Topmost; the check was set from the INI value at
    ''' load, and Topmost is written back at close.
    ''' </summary>
    Private Sub MenuVentanaSiempreVisibleCmd_Executed(sender As Object, e As System.Windows.Input.ExecutedRoutedEventArgs)
        Me.Topmost = MenuVentanaSiempreVisible.IsChecked
        e.Handled = True
    End Sub
#End Region '/FIN Acciones Elementos de Menú Ventana

#Region "Acciones Elementos de Menú Edición "
    ''' <summary>
    ''' Lanza copiar los elementos marcados IsSelectedTrue 
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub MenuEdicionCopyCmd_Executed(sender As Object, e As System.Windows.Input.ExecutedRoutedEventArgs)
        ' Gathers the full path of each selected item's original file, in the order
        ' ToListIsSelectedTrue returns them.
        Dim colorigen As New System.Collections.Specialized.StringCollection()
        For Each item In Uc_02MainAplicacion.coleccionObservable.ToListIsSelectedTrue()
            colorigen.Add(item.NombreFicheroORIGINAL.FullName) 'origen, su uri
        Next
        ' Clearing first removes every other clipboard format, so only the file drop list remains.
        Clipboard.Clear() 'Limpiar el Portapapeles
        ' Places the paths as a file drop list, the format the Windows shell accepts for pasting
        ' files. SetFileDropList rejects an empty collection, and MenuEdicionCopyCmd_CanExecute
        ' guards this by disabling the command when nothing is selected.
        Clipboard.SetFileDropList(colorigen) 'Copiar al clipboart
        ' Flush keeps the data on the clipboard after this application exits.
        Clipboard.Flush()
    End Sub
    ''' <summary>
    ''' Copy is enabled only when at least one file is selected; e.g. a count of 0 gives CanExecute
    ''' False, and a count of 3 gives True.
    ''' </summary>
    Private Sub MenuEdicionCopyCmd_CanExecute(sender As Object, e As System.Windows.Input.CanExecuteRoutedEventArgs)
        If (Uc_02MainAplicacion.coleccionObservable.CountTodosLosFicherosSeleccionados() = 0) Then
            e.CanExecute = False
        Else
            e.CanExecute = True
        End If
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Sorting by capture date is delegated to the control; its CanExecute below needs only a
    ''' non-empty list, not a selection.
    ''' </summary>
    Private Sub MenuEdicionOrdenarPorFechaDeTomaCmd_Executed(sender As Object, e As System.Windows.Input.ExecutedRoutedEventArgs)
        Uc_02MainAplicacion.ExecuteOrdenarPorFechas()
    End Sub
    Private Sub MenuEdicionOrdenarPorFechaDeTomaCmd_CanExecute(sender As Object, e As System.Windows.Input.CanExecuteRoutedEventArgs)
        If (Uc_02MainAplicacion.coleccionObservable.Count = 0) Then
            e.CanExecute = False
        Else
            e.CanExecute = True
        End If
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Select all, like sort by date and the JPG and RAW filters, is enabled as soon as the list
    ''' holds any item.
    ''' </summary>
    Private Sub MenuEdicionSelectAllCmd_Executed(sender As Object, e As System.Windows.Input.ExecutedRoutedEventArgs)
        Uc_02MainAplicacion.ExecuteSelectAll()
    End Sub
    Private Sub MenuEdicionSelectAllCmd_CanExecute(sender As Object, e As System.Windows.Input.CanExecuteRoutedEventArgs)
        If (Uc_02MainAplicacion.coleccionObservable.Count = 0) Then
            e.CanExecute = False
        Else
            e.CanExecute = True
        End If
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Unselecting is delegated to the control's UnselectAll and is enabled only while the selected
    ''' count is above zero.
    ''' </summary>
    Private Sub MenuEdicionQuitarSeleccionCmd_Executed(sender As Object, e As System.Windows.Input.ExecutedRoutedEventArgs)
        Uc_02MainAplicacion.UnselectAll()
    End Sub
    Private Sub MenuEdicionQuitarSeleccionCmd_CanExecute(sender As Object, e As System.Windows.Input.CanExecuteRoutedEventArgs)
        If (Uc_02MainAplicacion.coleccionObservable.CountTodosLosFicherosSeleccionados() = 0) Then
            e.CanExecute = False
        Else
            e.CanExecute = True
        End If
        e.Handled = True
    End Sub

    Private Sub MenuEdicionInvertirSeleccionCmd_Executed(sender As Object, e As System.Windows.Input.ExecutedRoutedEventArgs)
        Uc_02MainAplicacion.ExecuteInvertirSeleccion()
    End Sub
    ''' <summary>
    ''' Inverting is disabled when nothing is selected, so with an empty selection it cannot be used
    ''' to select every item; Select all covers that case.
    ''' </summary>
    Private Sub MenuEdicionInvertirSeleccionCmd_CanExecute(sender As Object, e As System.Windows.Input.CanExecuteRoutedEventArgs)
        If (Uc_02MainAplicacion.coleccionObservable.CountTodosLosFicherosSeleccionados() = 0) Then
            e.CanExecute = False
        Else
            e.CanExecute = True
        End If
        e.Handled = True
    End Sub
    ''' <summary>
    ''' Narrowing the selection to JPG images is done in the control; the RAW variant below works
    ''' the same way, and both are enabled whenever the list is non-empty.
    ''' </summary>
    Private Sub MenuEdicionSeleccionarSoloImagenesJPGCmd_Executed(sender As Object, e As System.Windows.Input.ExecutedRoutedEventArgs)
        Uc_02MainAplicacion.ExecuteSeleccionarSoloImagenesJPG()
    End Sub
    Private Sub MenuEdicionSeleccionarSoloImagenesJPGCmd_CanExecute(sender As Object, e As System.Windows.Input.CanExecuteRoutedEventArgs)
        If (Uc_02MainAplicacion.coleccionObservable.Count = 0) Then
            e.CanExecute = False
        Else
            e.CanExecute = True
        End If
        e.Handled = True
    End Sub

    Private Sub MenuEdicionSeleccionarSoloImagenesRaw_Executed(sender As Object, e As System.Windows.Input.ExecutedRoutedEventArgs)
        Uc_02MainAplicacion.ExecuteSeleccionarSoloImagenesRAW()
    End Sub
    Private Sub MenuEdicionSeleccionarSoloImagenesRaw_CanExecute(sender As Object, e As System.Windows.Input.CanExecuteRoutedEventArgs)
        If (Uc_02MainAplicacion.coleccionObservable.Count = 0) Then
            e.CanExecute = False
        Else
            e.CanExecute = True
        End If
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Lanza cambio de nombre
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub MenuEdicionCambioNombresImagenesCmd_Executed(sender As Object, e As System.Windows.Input.ExecutedRoutedEventArgs)
        ' The rename runs entirely in the control; this command only triggers it.
        Uc_02MainAplicacion.ExecuteButtonCambioDeNombre() 'Ejecutar cambio de nombres
    End Sub
    ''' <summary>
    ''' Se habilita si hay algún fichero seleccionado 
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub MenuEdicionCambioNombresImagenesCmd_CanExecute(sender As Object, e As System.Windows.Input.CanExecuteRoutedEventArgs)
        ' Enablement comes from the control's own check, not from the coleccionObservable counts
        ' used by the other edit commands.
        e.CanExecute = Uc_02MainAplicacion.CanExecuteHayFotosSeleccionadasEnElControl()
        e.Handled = True
    End Sub
#End Region '/Acciones Elementos de Menú Edición

#Region "Manejo de los elementos de menú, no comandos"
    ''' <summary>
    ''' Ejecutar funcion para expandir/contraer control de búsqueda de ficheros
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub BusquedaFicherosExpandirContraer_Click(sender As Object, e As RoutedEventArgs)
        ' This handler and the next two are plain menu clicks, not commands, so no CanExecute ever
        ' disables them; each one toggles a single panel of the control.
        Uc_02MainAplicacion.ZExpandirContraerControlBusquedaFicheros()
    End Sub
    ''' <summary>
    ''' Ejecutar funcion para expandir/contraer la barra de botones
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub BarraBotonesExpandirContraer_Click(sender As Object, e As RoutedEventArgs)
        Uc_02MainAplicacion.ZExpandirContraerBarraBotones()
    End Sub
    ''' <summary>
    ''' Ejecutar funcion para expandir/contraer la barra de status o información
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub BarraInformacionExpandirContraer_Click(sender As Object, e As RoutedEventArgs)
        Uc_02MainAplicacion.ZExpandirContraerBarraStatus()
    End Sub
#End Region '/FIN Manejo de los elementos de menú, no comandos"

#Region "Manejador para los elementos de miniaturas (ordenar y tamaño) "
    ''' <summary>
    ''' Ordenar asc--> Ninguna 
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub MenuMiniaturasOrdenarAscendenteNone_Click(sender As Object, e As RoutedEventArgs)
        ' The three order items act as a radio group: all are unchecked, the clicked one is
        ' checked, and the matching SortOrderE value is pushed to the control's combo box, so the
        ' menu and the combo show the same order.
        MenusCheckedFalseOrdenarAscendente()
        MenuMiniaturasOrdenarAscendenteNone.IsChecked = True
        Uc_02MainAplicacion.ComboBoxOrdenacionAscendente1.ZValorEnumeracion = SortOrderE.None
        e.Handled = True
    End Sub
    ''' <summary>
    ''' Ordenar asc--> Ascendente
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub MenuMiniaturasOrdenarAscendente_Click(sender As Object, e As RoutedEventArgs)
        MenusCheckedFalseOrdenarAscendente()
        MenuMiniaturasOrdenarAscendente.IsChecked = True
        Uc_02MainAplicacion.ComboBoxOrdenacionAscendente1.ZValorEnumeracion = SortOrderE.Ascendente
        e.Handled = True
    End Sub
    ''' <summary>
    ''' Ordenar asc--> Descendente
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub MenuMiniaturasOrdenarDescendente_Click(sender As Object, e As RoutedEventArgs)
        MenusCheckedFalseOrdenarAscendente()
        MenuMiniaturasOrdenarDescendente.IsChecked = True
        Uc_02MainAplicacion.ComboBoxOrdenacionAscendente1.ZValorEnumeracion = SortOrderE.Descendente
        e.Handled = True
    End Sub
    ''' <summary>
    ''' The shared reset for the order group; each of the three handlers calls it first, so after a
    ''' click exactly one item is checked.
    ''' </summary>
    Private Sub MenusCheckedFalseOrdenarAscendente()
        MenuMiniaturasOrdenarAscendenteNone.IsChecked = False
        MenuMiniaturasOrdenarAscendente.IsChecked = False
        MenuMiniaturasOrdenarDescendente.IsChecked = False
    End Sub

    ''' <summary>
    ''' None
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub MenuMiniaturasOrdenarPorNone_Click(sender As Object, e As RoutedEventArgs)
        ' The sort-by items follow the same pattern, using OrdenarFotosPorE values on
        ' ComboBoxOrdenarPor1. Any new item must also be added to MenusCheckedFalsOrdenarPor, or
        ' two items can remain checked.
        MenusCheckedFalsOrdenarPor()
        MenuMiniaturasOrdenarPorNone.IsChecked = True
        Uc_02MainAplicacion.ComboBoxOrdenarPor1.ZValorEnumeracion = OrdenarFotosPorE.None
        e.Handled = True
    End Sub
    ''' <summary>
    ''' Nombre archivo
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub MenuMiniaturasOrdenarNombreArchivo_Click(sender As Object, e As RoutedEventArgs)
        MenusCheckedFalsOrdenarPor()
        MenuMiniaturasOrdenarNombreArchivo.IsChecked = True
        Uc_02MainAplicacion.ComboBoxOrdenarPor1.ZValorEnumeracion = OrdenarFotosPorE.SoloElNombre
        e.Handled = True
    End Sub
    ''' <summary>
    ''' Extensión
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub MenuMiniaturasOrdenarExtensión_Click(sender As Object, e As RoutedEventArgs)
        MenusCheckedFalsOrdenarPor()
        MenuMiniaturasOrdenarExtensión.IsChecked = True
        Uc_02MainAplicacion.ComboBoxOrdenarPor1.ZValorEnumeracion = OrdenarFotosPorE.Extension
        e.Handled = True
    End Sub
    ''' <summary>
    ''' FechaHoraToma
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub MenuMiniaturasOrdenarFechaHoraToma_Click(sender As Object, e As RoutedEventArgs)
        MenusCheckedFalsOrdenarPor()
        MenuMiniaturasOrdenarFechaHoraToma.IsChecked = True
        Uc_02MainAplicacion.ComboBoxOrdenarPor1.ZValorEnumeracion = OrdenarFotosPorE.ExifFechaTomaImagen
        e.Handled = True
    End Sub
    ''' <summary>
    ''' ModeloCamara
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub MenuMiniaturasOrdenarModeloCamara_Click(sender As Object, e As RoutedEventArgs)
        MenusCheckedFalsOrdenarPor()
        MenuMiniaturasOrdenarModeloCamara.IsChecked = True
        Uc_02MainAplicacion.ComboBoxOrdenarPor1.ZValorEnumeracion = OrdenarFotosPorE.ExifEquipoModelo
        e.Handled = True
    End Sub
    ''' <summary>
    ''' FabricanteCamara
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub MenuMiniaturasOrdenarFabricanteCamara_Click(sender As Object, e As RoutedEventArgs)
        MenusCheckedFalsOrdenarPor()
        MenuMiniaturasOrdenarFabricanteCamara.IsChecked = True
        Uc_02MainAplicacion.ComboBoxOrdenarPor1.ZValorEnumeracion = OrdenarFotosPorE.ExifEquipoFabricante
        e.Handled = True
    End Sub
    ''' <summary>
    ''' VelocidadISO
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub MenuMiniaturasOrdenarVelocidadISO_Click(sender As Object, e As RoutedEventArgs)
        MenusCheckedFalsOrdenarPor()
        MenuMiniaturasOrdenarVelocidadISO.IsChecked = True
        Uc_02MainAplicacion.ComboBoxOrdenarPor1.ZValorEnumeracion = OrdenarFotosPorE.ExifVelocidadISO
        e.Handled = True
    End Sub
    ''' <summary>
    ''' VelocidadObturación
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub MenuMiniaturasOrdenarVelocidadObturación_Click(sender As Object, e As RoutedEventArgs)
        MenusCheckedFalsOrdenarPor()
        MenuMiniaturasOrdenarVelocidadObturación.IsChecked = True
        ' The shutter-speed item maps to the exposure-time value of the enumeration.
        Uc_02MainAplicacion.ComboBoxOrdenarPor1.ZValorEnumeracion = OrdenarFotosPorE.ExifTiempoExposicion
        e.Handled = True
    End Sub
    ''' <summary>
    ''' ValorApertura
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub MenuMiniaturasOrdenarValorApertura_Click(sender As Object, e As RoutedEventArgs)
        MenusCheckedFalsOrdenarPor()
        MenuMiniaturasOrdenarValorApertura.IsChecked = True
        Uc_02MainAplicacion.ComboBoxOrdenarPor1.ZValorEnumeracion = OrdenarFotosPorE.ExifValorAperturaDiafragmaFNumber
        e.Handled = True
    End Sub
    ''' <summary>
    ''' DistanciaFocal
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub MenuMiniaturasOrdenarDistanciaFocal_Click(sender As Object, e As RoutedEventArgs)
        MenusCheckedFalsOrdenarPor()
        MenuMiniaturasOrdenarDistanciaFocal.IsChecked = True
        Uc_02MainAplicacion.ComboBoxOrdenarPor1.ZValorEnumeracion = OrdenarFotosPorE.ExifDistanciaFocal
        e.Handled = True
    End Sub
    ''' <summary>
    ''' TamañoImagen
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub MenuMiniaturasOrdenarTamañoImagen_Click(sender As Object, e As RoutedEventArgs)
        MenusCheckedFalsOrdenarPor()
        MenuMiniaturasOrdenarTamañoImagen.IsChecked = True
        Uc_02MainAplicacion.ComboBoxOrdenarPor1.ZValorEnumeracion = OrdenarFotosPorE.TamañoImagen
        e.Handled = True
    End Sub

    'Resetear los menús que hacen referencia a la ordenación
    Private Sub MenusCheckedFalsOrdenarPor()
        ' Lists every item of the sort-by group; it must stay in step with the handlers above.
        MenuMiniaturasOrdenarPorNone.IsChecked = False
        MenuMiniaturasOrdenarNombreArchivo.IsChecked = False
        MenuMiniaturasOrdenarExtensión.IsChecked = False
        MenuMiniaturasOrdenarFechaHoraToma.IsChecked = False
        MenuMiniaturasOrdenarModeloCamara.IsChecked = False
        MenuMiniaturasOrdenarFabricanteCamara.IsChecked = False
        MenuMiniaturasOrdenarVelocidadISO.IsChecked = False
        MenuMiniaturasOrdenarVelocidadObturación.IsChecked = False
        MenuMiniaturasOrdenarValorApertura.IsChecked = False
        MenuMiniaturasOrdenarDistanciaFocal.IsChecked = False
        MenuMiniaturasOrdenarTamañoImagen.IsChecked = False
    End Sub
    ''' <summary>
    ''' Cambiar el tamaño de las miniaturas
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub MenuMiniaturasTamano01Cmd_Executed(sender As Object, e As System.Windows.Input.ExecutedRoutedEventArgs)
        ' Each size command writes one fixed value to ZTamañoMiniatura, rising from 84 here
        ' through 126, 168, 252 and 384 to 512 in the sixth command.
        Uc_02MainAplicacion.ZTamañoMiniatura = 84
        e.Handled = True
    End Sub
    Private Sub MenuMiniaturasTamano02Cmd_Executed(sender As Object, e As System.Windows.Input.ExecutedRoutedEventArgs)
        Uc_02MainAplicacion.ZTamañoMiniatura = 126
        e.Handled = True
    End Sub
    Private Sub MenuMiniaturasTamano03Cmd_Executed(sender As Object, e As System.Windows.Input.ExecutedRoutedEventArgs)
        Uc_02MainAplicacion.ZTamañoMiniatura = 168
        e.Handled = True
    End Sub
    Private Sub MenuMiniaturasTamano04Cmd_Executed(sender As Object, e As System.Windows.Input.ExecutedRoutedEventArgs)
        Uc_02MainAplicacion.ZTamañoMiniatura = 252
        e.Handled = True
    End Sub


    Private Sub MenuMiniaturasTamano05Cmd_Executed(sender As Object, e As System.Windows.Input.ExecutedRoutedEventArgs)
        Uc_02MainAplicacion.ZTamañoMiniatura = 384
        e.Handled = True
    End Sub
    Private Sub MenuMiniaturasTamano06Cmd_Executed(sender As Object, e As System.Windows.Input.ExecutedRoutedEventArgs)
        Uc_02MainAplicacion.ZTamañoMiniatura = 512
        e.Handled = True
    End Sub
    ''' <summary>
    ''' Shared CanExecute for the size commands. Handled is not set here, so the query keeps routing
    ''' after CanExecute is set to True.
    ''' </summary>
    Private Sub MenuMiniaturasCmd_CanExecute(sender As Object, e As System.Windows.Input.CanExecuteRoutedEventArgs)
        e.CanExecute = True 'Operativos siempre
    End Sub
#End Region '/FIN Manejador para los elementos de miniaturas (ordenar y tamaño) "

#Region "Manejador para los elementos del menú Herramientas "

    Private Sub MenuHerramientasCalculadoraCmd_Executed(sender As Object, e As System.Windows.Input.ExecutedRoutedEventArgs)
        ' The tools entries call static helpers of the shared library and use no state from this
        ' window.
        Dll_Wpf_UC_Libreria_2020.Util.Menus.WpfMenuMisHerramientas.AccionMenuHerramientasCalculadora()
        e.Handled = True
    End Sub
    Private Sub MenuHerramientasNotepadCmd_Executed(sender As Object, e As System.Windows.Input.ExecutedRoutedEventArgs)
        Dll_Wpf_UC_Libreria_2020.Util.Menus.WpfMenuMisHerramientas.AccionMenuHerramientasBlokDeNotas()
        e.Handled = True
    End Sub
    Private Sub MenuHerramientasNavegadorCmd_Executed(sender As Object, e As System.Windows.Input.ExecutedRoutedEventArgs)
        Dll_Wpf_UC_Libreria_2020.Util.Menus.WpfMenuMisHerramientas.AccionMenuHerramientasNavegador()
        e.Handled = True
    End Sub
    Private Sub MenuHerramientasOpcionesCmd_Executed(sender As Object, e As System.Windows.Input.ExecutedRoutedEventArgs)
        Dll_Wpf_UC_Libreria_2020.Util.Menus.WpfMenuMisHerramientas.AccionMenuHerramientasOpciones()
        e.Handled = True
    End Sub

#End Region '/FIN Manejador para los elementos del menú Herramientas "

#Region "Manejador para los elementos del menú Música (hiperlinks) "
    Private Sub MenuMusicaKamakawiwo_Click(sender As Object, e As RoutedEventArgs)
        ' Shell execution, the .NET Framework default, opens the page in the default browser.
        ' Any failure is swallowed silently.
        Try
            ' The same Process.Start pattern is repeated in the next two handlers, with only the
            ' address changed.
            Process.Start(New ProcessStartInfo("https://www.youtube.com/watch?v=V1bFr2SWP1I") With {.UseShellExecute = True})
        Catch ex As Exception
        End Try
    End Sub
    Private Sub MenuMusicaEricClapton_Click(sender As Object, e As RoutedEventArgs)
        Try
            Process.Start(New ProcessStartInfo("https://www.youtube.com/watch?v=zWI4-uLCosU") With {.UseShellExecute = True})
        Catch ex As Exception
        End Try
    End Sub
    Private Sub MenuMusicaCatStevensFatherAndSon_Click(sender As Object, e As RoutedEventArgs)
        Try
            Process.Start(New ProcessStartInfo("https://www.youtube.com/watch?v=4vHyzGslkWM") With {.UseShellExecute = True})
        Catch ex As Exception
        End Try
    End Sub
    Private Sub MenuMusicaAdele_Click(sender As Object, e As RoutedEventArgs)
        Try
            ' This item goes through the library's launcher object instead of Process.Start, and
            ' the Using disposes it after Execute; errors are ignored, as in the other music
            ' handlers.
            Using lanzador = New Dll_Wpf_UC_Libreria_2020.Util.Lanzar.LanzarLinkProcessStartCqs("https://www.youtube.com/watch?v=fh3gQsNXMQU")
                lanzador.Execute()
            End Using

        Catch ex As Exception
        End Try
    End Sub

#End Region '/FIN Manejador para los elementos del menú Música (hiperlinks) "

#Region "Manejador para los elementos del menú Ayuda "
    Private Sub MenuAyudaContenidosCmd_Executed(sender As Object, e As System.Windows.Input.ExecutedRoutedEventArgs)
        Try

            ' The help sound plays before the page opens. Both steps sit in one Try, so a failure
            ' in the sound skips opening the page and nothing is reported.
            Using miSonidoLanzarAyuda = New ReproducirSonidoHelp
                miSonidoLanzarAyuda.ExecuteTrabajo()
            End Using


            ' The help page is opened through the shell with its default handler.
            Process.Start(New ProcessStartInfo("http://documentacion.example/informatica/herramientas2022/H_FotosRenameImagenes2021-2024/2021_10_27_Renameimagenes2021.html") With {.UseShellExecute = True})

        Catch ex As Exception

        End Try
    End Sub
    Private Sub MenuAyudaWikipediaPaginaInicioCmd_Executed(sender As Object, e As System.Windows.Input.ExecutedRoutedEventArgs)
        ' Each help entry builds a WpfMenuAyuda with this window as its argument, runs one action
        ' and disposes it at End Using. Unlike the contents entry, these handlers have no Try and
        ' never set Handled, so exceptions from WpfMenuAyuda reach the caller.
        Using miAyuda = New WpfMenuAyuda(Me)
            miAyuda.AccionMenuAyudaWikypedia()
        End Using
    End Sub
    Private Sub MenuAyudaLicenciaCmd_Executed(sender As Object, e As System.Windows.Input.ExecutedRoutedEventArgs)
        Using miAyuda = New WpfMenuAyuda(Me)
            miAyuda.AccionMenuAyudaLicencia()
        End Using
    End Sub
    Private Sub MenuAyudaSoporteTecnicoCmd_Executed(sender As Object, e As System.Windows.Input.ExecutedRoutedEventArgs)
        Using miAyuda = New WpfMenuAyuda(Me)
            miAyuda.AccionMenuAyudaSoporteTecnico()
        End Using
    End Sub
    Private Sub MenuAyudaInformacionSistemaWinInstaladoCmd_Executed(sender As Object, e As System.Windows.Input.ExecutedRoutedEventArgs)
        Using miAyuda = New WpfMenuAyuda(Me)
            miAyuda.WpfLanzarAyudaHerramientaInformacionDelSistema()
        End Using
    End Sub
    Private Sub MenuAyudaInformacionSistemaDxDiagCmd_Executed(sender As Object, e As System.Windows.Input.ExecutedRoutedEventArgs)
        Using miAyuda = New WpfMenuAyuda(Me)
            miAyuda.WpfLanzarAyudaHerramientaDiagnosticoDirectX()
        End Using
    End Sub
    Private Sub MenuAyudaMonitorDeRecursosCmd_Executed(sender As Object, e As System.Windows.Input.ExecutedRoutedEventArgs)
        Using miAyuda = New WpfMenuAyuda(Me)
            miAyuda.WpfLanzarAyudaHerramientaMonitorDeRecursos()
        End Using
    End Sub
    Private Sub MenuAyudaMonitorDeRendimientoCmd_Executed(sender As Object, e As System.Windows.Input.ExecutedRoutedEventArgs)
        Using miAyuda = New WpfMenuAyuda(Me)
            miAyuda.WpfLanzarAyudaHerramientaMonitorDeRendimiento()
        End Using
    End Sub
    Private Sub MenuAyudaPanelDeControlCmd_Executed(sender As Object, e As System.Windows.Input.ExecutedRoutedEventArgs)
        Using miAyuda = New WpfMenuAyuda(Me)
            miAyuda.WpfLanzarAyudaHerramientaPanelDeControl()
        End Using

    End Sub
    Private Sub MenuAyudaSimboloDelSistemaCmd_Executed(sender As Object, e As System.Windows.Input.ExecutedRoutedEventArgs)
        Using miAyuda = New WpfMenuAyuda(Me)
            miAyuda.WpfLanzarAyudaHerramientaSimboloDelSistema()
        End Using
    End Sub
    Private Sub MenuAyudaVersionWindowsCmd_Executed(sender As Object, e As System.Windows.Input.ExecutedRoutedEventArgs)
        Using miAyuda = New WpfMenuAyuda(Me)
            miAyuda.WpfLanzarAyudaHerramientaVersionWindows()
        End Using
    End Sub
    Private Sub MenuAyudaInformarErrorCmd_Executed(sender As Object, e As System.Windows.Input.ExecutedRoutedEventArgs)
        Using miAyuda = New WpfMenuAyuda(Me)
            miAyuda.AccionMenuAyudaInformarError()
        End Using
    End Sub
    Private Sub MenuAyudaProporcionarSugerenciaCmd_Executed(sender As Object, e As System.Windows.Input.ExecutedRoutedEventArgs)
        Using miAyuda = New WpfMenuAyuda(Me)
            miAyuda.AccionMenuAyudaInformarError()
        End Using
    End Sub
    Private Sub MenuAyudaAcercaDeCmd_Executed(sender As Object, e As System.Windows.Input.ExecutedRoutedEventArgs)
        Using miAyuda = New WpfMenuAyuda(Me)
            miAyuda.AccionMenuAyudaAcercaDe()
        End Using
    End Sub
#End Region '/FIN Manejador para los elementos del menú Ayuda "


End Class
