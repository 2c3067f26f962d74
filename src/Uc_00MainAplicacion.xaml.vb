' Hosts a file-search control, loads thumbnail items for the files it finds on a background task,
' and shows them in a list box where they can be sorted, selected and passed to a rename dialog.
' When the search control reports completion, AccionProcesoCargaImagenesMiniaturaTask fills
' coleccionObservable, the collection the list box is bound to. Sorting and renaming both replace
' that field with a new collection, and each one then rebinds the list. Selection is kept twice:
' in the ListBox selection and in each item's IsSelected flag, and the handlers copy each one into
' the other. The slider size and both sort combos are saved to an INI file whose name comes from
' the module and whose section comes from the class.
Imports System.ComponentModel
Imports System.Globalization
Imports System.Text
Imports System.Threading
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Documents
Imports System.Windows.Input
Imports System.Windows.Threading

Public Class Uc_00MainAplicacion
    Friend coleccionObservable As New LayerModelo.ColeccionObservableOfItemUnaImagen
    ''' <summary>
    ''' Progress(Of T) captures the synchronization context of the thread that builds it, which is
    ''' the constructor's thread here. When the control is created on the UI thread, reports from
    ''' the background loader run this callback there, where the search control can be touched.
    ''' </summary>
    Private ReadOnly Progress As New Progress(Of Dll_Wpf_UC_Libreria_2020.Util.Numeros.PorcentajeRealizadoEventArgs)(Sub(percentaje)
                                                                                                                          ' Each report overwrites the info text with three
                                                                                                                          ' parts: the identifier, a line break, then the
                                                                                                                          ' estimated remaining time.
                                                                                                                          ControlBusquedaFicheros.ZAccesoProgressBar.Value = percentaje.ProcentajeRealizado
                                                                                                                          ControlBusquedaFicheros.ZAccesoTextBoxInformacionText = percentaje.Identificador
                                                                                                                          ControlBusquedaFicheros.ZAccesoTextBoxInformacionText &= Environment.NewLine
                                                                                                                          ControlBusquedaFicheros.ZAccesoTextBoxInformacionText &= percentaje.TiempoRestanteParaAcabarToString()
                                                                                                                      End Sub)
    ''' <summary>
    ''' Replaced together with TokenCancellation on every load, so these two fields always describe
    ''' the most recent run.
    ''' </summary>
    Private SourceCancellationToken As New System.Threading.CancellationTokenSource
    Private TokenCancellation As System.Threading.CancellationToken = SourceCancellationToken.Token

    ''' <summary>
    ''' Starts as a placeholder loader so that the IsBusy check at the start of the first load has
    ''' an object to query instead of Nothing.
    ''' </summary>
    Private ObjCargador As LayerModelo.ItemUnaImagenCargaDatosDirectorTask = LayerModelo.ItemUnaImagenCargaDatosDirectorTask.CreateNew

#Region "---------- GENERAL-INI  ----------"
    Private Sub MainWindow_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized 'Vinculamos el evento desde el código (también se puede hacer desde el cuado de propiedades) Initialized="MainWindow_Initialized"
        Me.LeerDatosDeIni()
    End Sub

    Public Sub LeerDatosDeIni()
        Try
            ' Both names are read by reflection. A module named Foo.exe gives the file name Foo,
            ' and the section is the declaring class name, so reading and saving always use the
            ' same file and section.
            Dim NombreFichero As String = System.IO.Path.GetFileNameWithoutExtension(System.Reflection.MethodBase.GetCurrentMethod.Module.Name)
            Dim NombreSeccion As String = System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.Name
            ' The search control loads its own settings first; if that throws, the slider and
            ' combos keep their designer values and the wrapped exception propagates.
            Me.ControlBusquedaFicheros.LeerDatosDeIni() 'Leer configuracion del control
            Using ini = New Dll_Wpf_UC_Libreria_2020.Util.Ini.IniFile(NombreFichero)
                ' 200 is used when the key is missing, so a first run without an INI file still
                ' gets a thumbnail size.
                sliderTamañoDiapositiva.Value = ini.GetDouble(NombreSeccion, "SliderTamañoDiapositiva", 200)
                Me.ComboBoxOrdenarPor1.ZTextoSelectedItem = ini.GetString(NombreSeccion, "ComboBoxOrdenarPor", "None")
                Me.ComboBoxOrdenacionAscendente1.ZTextoSelectedItem = ini.GetString(NombreSeccion, "ComboBoxOrdenacionAscendente", "None")
            End Using
        Catch ex As Exception
            ' The message is wrapped with context and rethrown; the original exception is kept as
            ' the inner exception so its stack trace survives.
            Using MyStringWriter As New IO.StringWriter
                MyStringWriter.WriteLine("---")
                MyStringWriter.WriteLine("Ocurrió durante el proceso de Lectura de datos de 'INI' ")
                MyStringWriter.WriteLine(ex.Message)
                MyStringWriter.WriteLine(" /Eof")
                MyStringWriter.Flush()
                Throw New Exception(MyStringWriter.ToString, ex)
            End Using

        End Try
    End Sub

    ''' <summary>
    ''' Mirrors LeerDatosDeIni key by key, so every value written here is read back under the same
    ''' section and key name.
    ''' </summary>
    Public Sub GuardarDatosEnIni()
        Try
            Dim NombreFichero As String = System.IO.Path.GetFileNameWithoutExtension(System.Reflection.MethodBase.GetCurrentMethod.Module.Name)
            Dim NombreSeccion As String = System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.Name
            Me.ControlBusquedaFicheros.GuardarDatosEnIni() 'Guardamos configuración del control
            Using ini = New Dll_Wpf_UC_Libreria_2020.Util.Ini.IniFile(NombreFichero)
                ini.WriteValue(NombreSeccion, "SliderTamañoDiapositiva", sliderTamañoDiapositiva.Value)
                ini.WriteValue(NombreSeccion, "ComboBoxOrdenarPor", Me.ComboBoxOrdenarPor1.ZTextoSelectedItem)
                ini.WriteValue(NombreSeccion, "ComboBoxOrdenacionAscendente", Me.ComboBoxOrdenacionAscendente1.ZTextoSelectedItem)
                ' Flushes before the Using block disposes the file object, so the values are
                ' written out.
                ini.Flush()
            End Using
        Catch ex As Exception
            Using MyStringWriter As New IO.StringWriter
                MyStringWriter.WriteLine("---")
                MyStringWriter.WriteLine("Ocurrió durante el proceso de escritura de datos de 'INI' ")
                MyStringWriter.WriteLine(ex.Message)
                MyStringWriter.WriteLine(" /Eof")
                MyStringWriter.Flush()
                Throw New Exception(MyStringWriter.ToString, ex)
            End Using
        End Try
    End Sub

#End Region

#Region "---------- MENU  ----------"
    ''' <summary>
    ''' Uses the list's SelectedItem rather than the image that was clicked; with several items
    ''' selected, WPF returns the first one in the selection.
    ''' </summary>
    Private Sub Image_MouseDoubleClick(sender As Object, e As MouseButtonEventArgs) 'MouseDoubleClick="Image_MouseDoubleClick"
        Dim ObjItemUnaImagen As LayerModelo.ItemUnaImagen = CType(Me.MyListBoxFotos.SelectedItem, H_RenameImagenes2021.LayerModelo.ItemUnaImagen)
        If ObjItemUnaImagen Is Nothing Then Exit Sub
        Using NewLanzadorLink As New Dll_Wpf_UC_Libreria_2020.Util.Lanzar.LanzarLinkProcessStartCqs(ObjItemUnaImagen.NombreFicheroORIGINAL.FullName)
            NewLanzadorLink.Execute()
        End Using

    End Sub

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Runs after InitializeComponent because it sets options on ControlBusquedaFicheros, which
        ' only exists once the XAML has been loaded.
        ProcesoBusqueda()
    End Sub

#Region "---------- BOTONES MENÚ  ----------"

    ''' <summary>
    ''' Clears the directory and unbinds the list; coleccionObservable itself is left as it is.
    ''' </summary>
    Public Sub AccionDeMenuNuevo()
        Me.ControlBusquedaFicheros.ZDirectorioInicialString = String.Empty
        Me.MyListBoxFotos.ItemsSource = Nothing
    End Sub
#End Region

    ''' <summary>
    ''' Configures a non-recursive search that skips hidden, empty and non-existent directories and
    ''' files, but accepts drive roots and read-only entries.
    ''' </summary>
    Public Sub ProcesoBusqueda()
        Me.coleccionObservable.Clear()
        With Me.ControlBusquedaFicheros

            .ZDirectorioInicialString = String.Empty
            .ZOpcionesDeBusqueda.PermitirBusquedasRecursivasEnSubdirectorios = False
            'Directorios
            .ZOpcionesDeBusqueda.PermitirDirectoriosOcultos = False
            .ZOpcionesDeBusqueda.PermitirDirectoriosVacios = False
            .ZOpcionesDeBusqueda.PermitirDirectoriosQueNoExistenEnDisco = False
            .ZOpcionesDeBusqueda.PermitirDirectoriosRaizDeUnidades = True
            .ZOpcionesDeBusqueda.PermitirDirectoriosReadOnly = True
            'Ficheros
            .ZOpcionesDeBusqueda.PermitirFicherosOcultos = False
            .ZOpcionesDeBusqueda.PermitirFicherosQueNoExistenEnDisco = False
            .ZOpcionesDeBusqueda.PermitirFicherosReadOnly = True
            .ZOpcionesDeBusqueda.PermitirFicherosVacios = False
        End With
    End Sub

#Region "---------- EVENTOS ESPECIFICOS DEL CONTROL ----------"

    ''' <summary>
    ''' Any edit to the directory text throws away the loaded items, so the list never shows images
    ''' from a previous directory.
    ''' </summary>
    Private Sub ControlBusquedaFicheros_ZTextDirectorioChanged(sender As Object, e As RoutedEventArgs) Handles ControlBusquedaFicheros.ZTextDirectorioChanged
        Me.coleccionObservable.Clear()
        Me.MyListBoxFotos.ItemsSource = Nothing

        e.Handled = True
    End Sub

    Private Sub ControlBusquedaFicheros_ZBotonBorrarPulsado(sender As Object, e As RoutedEventArgs) Handles ControlBusquedaFicheros.ZBotonBorrarPulsado
        Me.coleccionObservable.Clear()
        Me.MyListBoxFotos.ItemsSource = Nothing
        e.Handled = True
    End Sub

    ''' <summary>
    ''' AccionProcesoCargaImagenesMiniaturaTask is an Async Sub and returns at its first Await. The
    ''' binding below is therefore set up before loading finishes, and the loaded items arrive later
    ''' in this same collection object.
    ''' </summary>
    Private Sub ControlBusquedaFicheros_ZTaskCompletado(sender As Object, e As RoutedEventArgs) Handles ControlBusquedaFicheros.ZTaskCompletado
        Me.AccionProcesoCargaImagenesMiniaturaTask()

        Me.MyListBoxFotos.DataContext = Me.coleccionObservable

        ' Setting a dependency property to the value it already holds raises no change, so
        ' ItemsSource is set to Nothing first to make the ListBox rebuild its items. The same pair
        ' of lines recurs wherever the list is refreshed.
        Me.MyListBoxFotos.ItemsSource = Nothing
        Me.MyListBoxFotos.ItemsSource = Me.coleccionObservable

        Me.UnselectAll()
        Me.SetInfoSeleccionados()

        e.Handled = True
    End Sub

#End Region

#Region "---------- SeleccionImagen ----------"

    ''' <summary>
    ''' Copies the ListBox selection into each item's IsSelected flag, so that model-side counts
    ''' such as CountTodosLosFicherosSeleccionados match what the user selected.
    ''' </summary>
    Private Sub MyListBoxFotos_SelectionChanged(sender As Object, args As SelectionChangedEventArgs) Handles MyListBoxFotos.SelectionChanged

        For Each itemRemove As LayerModelo.ItemUnaImagen In args.RemovedItems
            itemRemove.IsSelected = False
        Next

        For Each itemAdd As LayerModelo.ItemUnaImagen In args.AddedItems
            itemAdd.IsSelected = True
        Next

        Me.SetInfoSeleccionados()

        args.Handled = True
    End Sub

    ''' <summary>
    ''' Acts on the item whose check box changed, not on the ListBox's SelectedItem.
    ''' Checked also fires when the bound IsSelected turns True from code.
    ''' </summary>
    Private Sub CheckBoxImagenSeleccionada_Checked(sender As Object, e As RoutedEventArgs) 'Checked="CheckBoxImagenSeleccionada_Checked"
        Dim ItemSelelected As LayerModelo.ItemUnaImagen = CType(CType(sender, FrameworkElement).DataContext, H_RenameImagenes2021.LayerModelo.ItemUnaImagen)
        ' Exits when the check box has no item as its DataContext, for example before its template
        ' is bound.
        If ItemSelelected Is Nothing Then Exit Sub
        ItemSelelected.IsSelected = True
        Me.SetInfoSeleccionados()
        e.Handled = True
    End Sub


    Private Sub CheckBoxImagenSeleccionada_Unchecked(sender As Object, e As RoutedEventArgs) 'Unchecked="CheckBoxImagenSeleccionada_Unchecked"
        Dim ItemSelelected As LayerModelo.ItemUnaImagen = CType(CType(sender, FrameworkElement).DataContext, H_RenameImagenes2021.LayerModelo.ItemUnaImagen)
        If ItemSelelected Is Nothing Then Exit Sub
        ItemSelelected.IsSelected = False
        Me.SetInfoSeleccionados()
        e.Handled = True
    End Sub

#End Region

#End Region

#Region "---------- HERRAMIENTAS -------------"

    ''' <summary>
    ''' Shows the total number of loaded items, not the number selected: with 12 items loaded and 3
    ''' selected it shows 12. The Integer is converted to text implicitly.
    ''' </summary>
    Private Sub SetInfoSeleccionados()
        Me.textBoxNumeroImagenesTotales.Text = Me.coleccionObservable.Count
    End Sub

#Region "------------ Acciones desde botón lateral izquierdo --------------"

    Private Sub ButtonOrdenarPorFechaCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs) 'Executed="ButtonOrdenarPorFechaCmd_Executed"
        Me.ExecuteOrdenarPorFechas()
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Sorting by date is enabled only while the list shows at least one item.
    ''' </summary>
    Private Sub ButtonOrdenarPorFechaCmd_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs) 'CanExecute="ButtonOrdenarPorFechaCmd_CanExecute"
        e.CanExecute = Me.CanExecuteHayFotosEnElControl
    End Sub
    ''' <summary>
    ''' Checks the list box for Nothing before reading Items, so the command can be queried before
    ''' the named element has been assigned.
    ''' </summary>
    Friend Function CanExecuteHayFotosEnElControl() As Boolean
        Dim resultado As Boolean = False
        If Me.MyListBoxFotos IsNot Nothing Then
            If Me.MyListBoxFotos.Items.Count > 0 Then
                resultado = True
            End If
        End If
        Return resultado
    End Function

    ''' <summary>
    ''' No sort is done here directly; it happens in ComboBoxOrdenarPor1_SelectionChanged, which
    ''' runs if setting these values changes the combos' selection.
    ''' </summary>
    Friend Sub ExecuteOrdenarPorFechas()
        Me.ComboBoxOrdenarPor1.ZValorEnumeracion = H_RenameImagenes2021.LayerModelo.OrdenarFotosPorE.ExifFechaTomaImagen
        Me.ComboBoxOrdenacionAscendente1.ZValorEnumeracion = H_RenameImagenes2021.LayerModelo.SortOrderE.Ascendente
    End Sub

    Private Sub ButtonUnSelecctAllCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs) 'Executed="ButtonUnSelecctAllCmd_Executed"
        Me.UnselectAll()
        e.Handled = True
    End Sub

    Private Sub ButtonUnSelecctAllCmd_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs) 'CanExecute="ButtonUnSelecctAllCmd_CanExecute"
        e.CanExecute = Me.CanExecuteHayFotosSeleccionadasEnElControl
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Counts selected items in the model collection rather than in the ListBox, so check-box
    ''' changes made from the item templates are included.
    ''' </summary>
    Friend Function CanExecuteHayFotosSeleccionadasEnElControl() As Boolean
        If Me.coleccionObservable.CountTodosLosFicherosSeleccionados = 0 Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Clears the model flags first and rebinds the list so the templates show the cleared flags,
    ''' then clears the ListBox selection itself.
    ''' </summary>
    Friend Sub UnselectAll()
        Me.coleccionObservable.UnSelectAll() 'Deseleccionamos todos

        Me.MyListBoxFotos.DataContext = Me.coleccionObservable
        Me.MyListBoxFotos.ItemsSource = Nothing
        Me.MyListBoxFotos.ItemsSource = Me.coleccionObservable
        Me.MyListBoxFotos.UnselectAll()

        Me.SetInfoSeleccionados()
    End Sub

    Private Sub ButtonSeleccionarTodoCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs) 'Executed="ButtonSeleccionarTodoCmd_Executed"
        Me.ExecuteSelectAll()
        e.Handled = True
    End Sub

    Private Sub ButtonSeleccionarTodoCmd_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs) 'CanExecute="ButtonSeleccionarTodoCmd_CanExecute"
        e.CanExecute = Me.CanExecuteHayFotosEnElControl
        e.Handled = True
    End Sub
    ''' <summary>
    ''' ListBox.SelectAll throws NotSupportedException when SelectionMode is Single, so this relies
    ''' on the list being set to a multi-select mode.
    ''' </summary>
    Friend Sub ExecuteSelectAll()
        Me.coleccionObservable.SelectAll()
        Me.MyListBoxFotos.DataContext = Me.coleccionObservable
        Me.MyListBoxFotos.ItemsSource = Nothing
        Me.MyListBoxFotos.ItemsSource = Me.coleccionObservable
        Me.MyListBoxFotos.SelectAll()
        Me.SetInfoSeleccionados()
    End Sub

    Private Sub ButtonCambioDeNombreCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs) 'Executed="ButtonCambioDeNombreCmd_Executed"
        Me.ExecuteButtonCambioDeNombre()
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Rename is enabled only when at least one item is selected; with 0 selected the dialog cannot
    ''' be opened.
    ''' </summary>
    Private Sub ButtonCambioDeNombreCmd_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs) 'CanExecute="ButtonCambioDeNombreCmd_CanExecute"
        If Me.coleccionObservable.CountTodosLosFicherosSeleccionados = 0 Then
            e.CanExecute = False
        Else
            e.CanExecute = True
        End If
        e.Handled = True
    End Sub

    Friend Sub ExecuteButtonCambioDeNombre()

        ' The dialog works on the current collection and, when it returns True, hands back the
        ' collection this control should show from then on.
        Dim winDialog As New WindowHerramientaCambioNombreDialog With {.ZColeccionObservableOfItemUnaImagen = Me.coleccionObservable}

        If winDialog.ShowDialog = True Then
            Me.coleccionObservable = winDialog.ZColeccionObservableOfItemUnaImagen
            Me.MyListBoxFotos.DataContext = Me.coleccionObservable
            Me.MyListBoxFotos.ItemsSource = Nothing
            Me.MyListBoxFotos.ItemsSource = Me.coleccionObservable
        End If
        ' Close after ShowDialog has no effect on a window that has already closed; it is kept so
        ' the dialog is closed on both outcomes.
        winDialog.Close()

        ' Selection is cleared whether the dialog was accepted or cancelled.
        Me.UnselectAll()
        Me.SetInfoSeleccionados()

    End Sub


#End Region

    ''' <summary>
    ''' Handles both combos and reads both current values every time, so changing either one sorts
    ''' again with both criteria.
    ''' </summary>
    Private Sub ComboBoxOrdenarPor1_SelectionChanged(sender As Object, e As SelectionChangedEventArgs) Handles ComboBoxOrdenarPor1.SelectionChanged, ComboBoxOrdenacionAscendente1.SelectionChanged

        Dim OrdenarPor As H_RenameImagenes2021.LayerModelo.OrdenarFotosPorE = Me.ComboBoxOrdenarPor1.ZValorEnumeracion
        Dim SortingOrder As H_RenameImagenes2021.LayerModelo.SortOrderE = Me.ComboBoxOrdenacionAscendente1.ZValorEnumeracion
        'Aplicamos la ordenacion
        Me.ZOrdenarPor(OrdenarPor, SortingOrder)
        e.Handled = True
    End Sub

    Public Sub ZOrdenarPor(ByVal OrdenarFotosPor As H_RenameImagenes2021.LayerModelo.OrdenarFotosPorE, ByVal SortOrder As H_RenameImagenes2021.LayerModelo.SortOrderE)
        ' The factory returns a collection that replaces the field, so the list must be rebound;
        ' any selection is cleared after every sort.
        Me.coleccionObservable = LayerModelo.ColeccionObservableFabricaOrdenaciones.OrdenarFactory(Me.coleccionObservable, OrdenarFotosPor, SortOrder)

        Me.MyListBoxFotos.DataContext = Me.coleccionObservable

        Me.MyListBoxFotos.ItemsSource = Nothing
        Me.MyListBoxFotos.ItemsSource = Me.coleccionObservable

        Me.UnselectAll()
        Me.SetInfoSeleccionados()
    End Sub

#Region "----------- PROPIEDADES ----------"

    ''' <summary>
    ''' Passes straight through to the slider; this is the same value that is saved to the INI file
    ''' as SliderTamañoDiapositiva.
    ''' </summary>
    Public Property ZTamañoMiniatura As Double
        Get
            Return Me.sliderTamañoDiapositiva.Value
        End Get
        Set(value As Double)
            Me.sliderTamañoDiapositiva.Value = value
        End Set
    End Property
#End Region

#Region "      CargaMiniBackGroundWork          "

    ''' <summary>
    ''' An Async Sub cannot be awaited by its caller, so every failure is caught inside and shown in
    ''' Notepad and written to the log instead of being thrown to the event handler.
    ''' </summary>
    Private Async Sub AccionProcesoCargaImagenesMiniaturaTask()
        Try
            ' A load still running from an earlier search is cancelled first. Each load gets a new
            ' token source, so a cancellation from an earlier run does not carry over to this one.
            If Me.ObjCargador.IsBusy Then Me.SourceCancellationToken.Cancel()
            Me.SourceCancellationToken = New CancellationTokenSource
            Me.TokenCancellation = Me.SourceCancellationToken.Token

            Me.ControlBusquedaFicheros.ZAccesoTextBoxInformacionText = "[Carga imágenes miniatura] Iniciando el proceso....  Espera"

            ' The loader receives the files found by the search control, the shared Progress
            ' object and this run's token.
            Me.ObjCargador = New LayerModelo.ItemUnaImagenCargaDatosDirectorTask(ControlBusquedaFicheros.ZColeccionObservableFicherosEncontradosFI, Progress, Me.TokenCancellation)
            Me.ObjCargador.SeEscribeElLog = True
            ' This run keeps its own loader and token source: a later search replaces the fields.
            Dim cargador As LayerModelo.ItemUnaImagenCargaDatosDirectorTask = Me.ObjCargador, fuente As CancellationTokenSource = Me.SourceCancellationToken
            ' ExecuteTrabajo runs on the thread pool; the code after Await resumes on the UI
            ' thread's captured context, which is why the collection and controls can be updated
            ' below.
            Await Task.Run(Sub() cargador.ExecuteTrabajo())
            ' The outcome is taken from the loader's own TaskStatus property, not from the task
            ' returned by Task.Run.
            Select Case cargador.TaskStatus
                Case TaskStatus.RanToCompletion
                    Me.ControlBusquedaFicheros.ZAccesoTextBoxInformacionText = "[Carga imágenes miniatura] ¡¡ Hecho!!"
                    ' The collection is cleared and refilled in place, so the list keeps its
                    ' binding to the same object.
                    Me.coleccionObservable.Clear()
                    For Each x As LayerModelo.ItemUnaImagen In cargador.ListaItemUnaImagenFinal
                        Me.coleccionObservable.Add(x)
                    Next

                Case TaskStatus.Faulted
                    ' A fault with an empty result list is reported as a directory with no files;
                    ' a fault after some items were loaded is shown in Notepad and logged.
                    If cargador.ListaItemUnaImagenFinal.Count = 0 Then
                        Me.ControlBusquedaFicheros.ZAccesoTextBoxInformacionText = "[Carga imágenes miniatura] -Proceso terminado"
                        ControlBusquedaFicheros.ZAccesoTextBoxInformacionText &= Environment.NewLine
                        ControlBusquedaFicheros.ZAccesoTextBoxInformacionText &= "No se ha encontrado ningún fichero en el directorio"
                    Else
                        Me.ControlBusquedaFicheros.ZAccesoTextBoxInformacionText = "error no controlado"
                        Dll_Wpf_UC_Libreria_2020.Util.Lanzar.WpfLanzarNotepad.MostarTextoToNotePad(cargador.MyResultadoValidacionPersonalizada.DescripcionProblema)
                        My.Application.WriteEntryError(cargador.MyResultadoValidacionPersonalizada.DescripcionProblema)
                    End If

                Case TaskStatus.Canceled
                    ' Appends to the current info text rather than replacing it, so the last
                    ' progress message stays visible above it.
                    ControlBusquedaFicheros.ZAccesoTextBoxInformacionText &= "Cancelado por el usuario"
                    ControlBusquedaFicheros.ZAccesoTextBoxInformacionText &= Environment.NewLine

                ' Any other status is treated as an error: the report is thrown and then handled
                ' by the outer Catch, which shows it in Notepad and logs it.
                Case Else
                    Using MyStringWriter As New IO.StringWriter(CultureInfo.CurrentCulture)
                        MyStringWriter.WriteLine("----")
                        MyStringWriter.WriteLine("ERROR {0} > {1} > {2}", System.Reflection.MethodBase.GetCurrentMethod.Module.Name, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.Name, System.Reflection.MethodBase.GetCurrentMethod.Name)
                        MyStringWriter.WriteLine("Problema detectado: ")
                        MyStringWriter.WriteLine("El proceso Task no actualiza correctamente la variable TaskStatus")
                        MyStringWriter.WriteLine("Valor recibido: [{0}]", cargador.TaskStatus)
                        MyStringWriter.WriteLine("-------------")
                        MyStringWriter.WriteLine(cargador.ToInforme)
                        MyStringWriter.WriteLine("/ Eof")
                        MyStringWriter.Flush()
                        Throw New Exception(MyStringWriter.ToString)
                    End Using
            End Select
            ' Disposes this run's own token source, not the field, which a later run may already
            ' have replaced.
            fuente.Dispose()

        Catch ex As Exception
            Dll_Wpf_UC_Libreria_2020.Util.Lanzar.WpfLanzarNotepad.MostarTextoToNotePad(ex.Message)
            My.Application.WriteEntryError(ex.Message)
        End Try
        ' Runs after both the success path and the error path, so the count matches whatever the
        ' collection now holds.
        Me.SetInfoSeleccionados()
    End Sub

#End Region

#End Region

End Class
