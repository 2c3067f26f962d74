' A WPF user control that lists the photos found by the child search control
' ControlBusquedaFicheros and lets the user select, sort, open and rename them. When the search
' control raises ZTaskCompletado, AccionProcesoCargaImagenesMiniaturaTask runs the thumbnail
' loader on a pool thread and then refills coleccionObservable on the UI thread. Every view change
' (sort, select all, unselect, rename) replaces or edits coleccionObservable and then rebinds
' MyListBoxFotos to it. Selection is kept in two places, the list box selection and each item's
' IsSelected flag; the counters and most CanExecute tests read the flags. Layout settings and sort
' choices are read from an INI file on Initialized and written back by GuardarDatosEnIni.
Imports System.ComponentModel
Imports System.IO
Imports System.Threading
Imports H_RenameImagenes2021.LayerModelo
Imports Dll_Wpf_UC_Libreria_2020
Imports Dll_Wpf_UC_Libreria_2020.Util.Ini
Imports Dll_Wpf_UC_Libreria_2020.Util.Lanzar
Imports Dll_Wpf_UC_Libreria_2020.Util.Numeros
Class Uc_02MainAplicacion

#Region "----Partial Class----"

    ''' <summary>
    ''' Colección donde residen los objetos que contienen todas las imágenes que se van a tratar
    ''' </summary>
    Friend coleccionObservable As New ColeccionObservableOfItemUnaImagen

    ''' <summary>
    ''' Progress, necesario para acceder a.......
    ''' </summary>
    Private ReadOnly Progress As New Progress(Of PorcentajeRealizadoEventArgs)(Sub(percentaje)
                                                                                  ' Progress(Of T) posts each report to the
                                                                                  ' synchronization context captured when this field
                                                                                  ' was created with the control, so the loader can
                                                                                  ' report from its pool thread while this handler
                                                                                  ' writes to the progress bar and text box on the UI
                                                                                  ' thread; the text is rebuilt each time as
                                                                                  ' identifier, newline, remaining time.
                                                                                  ControlBusquedaFicheros.ZAccesoProgressBar.Value = percentaje.ProcentajeRealizado
                                                                                  ControlBusquedaFicheros.ZAccesoTextBoxInformacionText = percentaje.Identificador
                                                                                  ControlBusquedaFicheros.ZAccesoTextBoxInformacionText &= System.Environment.NewLine
                                                                                  ControlBusquedaFicheros.ZAccesoTextBoxInformacionText &= percentaje.TiempoRestanteParaAcabarToString()

                                                                              End Sub)

#End Region

#Region "----Task----"


    ''' <summary>
    ''' A source exists from construction so CancelarCarga has something to cancel before any load
    ''' has started; each run replaces it.
    ''' </summary>
    Private SourceCancellationToken As New CancellationTokenSource
    Private TokenCancellation As CancellationToken = SourceCancellationToken.Token


    ''' <summary>
    ''' Created up front so CancelarCarga can read IsBusy before the first search completes.
    ''' </summary>
    Private ObjCargador As ItemUnaImagenCargaDatosDirectorTask = ItemUnaImagenCargaDatosDirectorTask.CreateNew()
    ''' <summary>
    ''' As an Async Sub it returns to its caller at the first Await; the rest resumes on the UI
    ''' thread once the loader ends, which is why it can touch controls and coleccionObservable
    ''' directly.
    ''' </summary>
    Private Async Sub AccionProcesoCargaImagenesMiniaturaTask()


        'Task------------------------------------>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>
        ' A load still running from an earlier search is cancelled first.
        CancelarCarga()
        ' A cancelled CancellationTokenSource cannot be reset, so each run gets a new source and
        ' token.
        SourceCancellationToken = New CancellationTokenSource
        TokenCancellation = SourceCancellationToken.Token


        ControlBusquedaFicheros.ZAccesoTextBoxInformacionText = "[Carga imágenes miniatura] Iniciando el proceso....  Espera"

        ' The loader reads the files found by ControlBusquedaFicheros, reports through the shared
        ' Progress and watches only this run's token.
        ObjCargador = New ItemUnaImagenCargaDatosDirectorTask(ControlBusquedaFicheros.ZColeccionObservableFicherosEncontradosFI, Progress, TokenCancellation) With {.SeEscribeElLog = True}
        ' This run keeps its own loader and token source: a later search replaces the fields.
        Dim cargador As ItemUnaImagenCargaDatosDirectorTask = ObjCargador, fuente As CancellationTokenSource = SourceCancellationToken


        'Este simplemente captura y traslada el texto, El problema esta en el control que lo recibe
        Try

            ' The outcome is taken from the loader's own TaskStatus property, not from the Task
            ' returned by Task.Run; an exception thrown by ExecuteTrabajo comes out of the Await
            ' and lands in the Catch below.
            Await Task.Run(Sub() cargador.ExecuteTrabajo())

            Select Case cargador.TaskStatus

                Case TaskStatus.RanToCompletion

                    ControlBusquedaFicheros.ZAccesoTextBoxInformacionText = "[Carga imágenes miniatura] ¡¡ Hecho!!"
                    ' Items are replaced, not merged: the old content is cleared before copying
                    ' the loader's final list.
                    coleccionObservable.Clear()
                    For Each objListaFinal In cargador.ListaItemUnaImagenFinal
                        coleccionObservable.Add(objListaFinal)
                    Next

                Case TaskStatus.Faulted


                    ' A fault with an empty result list is reported as a directory with no files
                    ' rather than as an error.
                    If cargador.ListaItemUnaImagenFinal.Count = 0 Then


                        ControlBusquedaFicheros.ZAccesoTextBoxInformacionText = "[Carga imágenes miniatura] -Proceso terminado"
                        ControlBusquedaFicheros.ZAccesoTextBoxInformacionText &= System.Environment.NewLine
                        ControlBusquedaFicheros.ZAccesoTextBoxInformacionText &= "No se ha encontrado ningún fichero en el directorio"

                    Else

                        ' A fault after some items were built shows the loader's problem
                        ' description in Notepad and logs it; coleccionObservable keeps its
                        ' previous content.
                        ControlBusquedaFicheros.ZAccesoTextBoxInformacionText = "error no controlado"


                        '*************************************************************************************************************
                        WpfLanzarNotepad.MostarTextoToNotePad(cargador.MyResultadoValidacionPersonalizada.DescripcionProblema)
                        '///////////////////////////////////////////////////////////////////////////////////////////////////////////
                        'Diseño por contrato mensaje para "code contract"
                        'Programacion defensiva, enviar mensaje,  para la depuracion en tiempo de desarrollo
                        My.Application.WriteEntryError(cargador.MyResultadoValidacionPersonalizada.DescripcionProblema)

                    End If

                Case TaskStatus.Canceled
                    ' Appended with &= so the progress text already shown stays above the
                    ' cancellation note.
                    ControlBusquedaFicheros.ZAccesoTextBoxInformacionText &= "Cancelado por el usuario"
                    ControlBusquedaFicheros.ZAccesoTextBoxInformacionText &= System.Environment.NewLine


                Case Else

                    ' Any other status means the loader ended without a final state; a report with
                    ' module, type, method, the received status and the loader's ToInforme is
                    ' built and thrown.
                    Using MyStringWriter As New StringWriter(Globalization.CultureInfo.CurrentCulture)

                        MyStringWriter.WriteLine("----")
                        MyStringWriter.WriteLine("ERROR {0} > {1} > {2}",
                                                 System.Reflection.MethodBase.GetCurrentMethod().Module.Name,
                                                 System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name,
                                                 System.Reflection.MethodBase.GetCurrentMethod().Name)
                        MyStringWriter.WriteLine("Problema detectado: ")
                        MyStringWriter.WriteLine("El proceso Task no actualiza correctamente la variable TaskStatus")
                        MyStringWriter.WriteLine("Valor recibido: [{0}]", cargador.TaskStatus)

                        MyStringWriter.WriteLine("-------------")
                        MyStringWriter.WriteLine(cargador.ToInforme)

                        MyStringWriter.WriteLine("/ Eof")
                        MyStringWriter.Flush()
                        ' Thrown inside the Try, so this method's own Catch shows it in Notepad
                        ' and logs it; catching here matters because an exception leaving an Async
                        ' Sub would be raised on the synchronization context.
                        Throw New Exception(MyStringWriter.ToString)

                    End Using

            End Select

        Catch ex As Exception
            '///////////////////////////////////////////////////////////////////////////////////////////////////////////
            '    'Trabaja en un hilo
            '    'aunque solo sea por diseño por contrato ¿que informacion hay que enviar?
            '///////////////////////////////////////////////////////////////////////////////////////////////////////////
            WpfLanzarNotepad.MostarTextoToNotePad(ex.Message)
            ' En el ensamblado mydiagnostcs balcamencion la escritura del log en el AplicationWrtie la cual posee la logica
            ' del lanzamieto de excepciones para modo release
            My.Application.WriteEntryError(ex.Message)

        Finally
            ' Disposes only this run's source; the fields may already hold a newer one created by
            ' a later search.
            fuente.Dispose()
        End Try

        ' Runs after every outcome, errors included, so the total and selected counters always
        ' match coleccionObservable.
        SetInfoSeleccionados()
        'Task///////////////////////////////////////////////////////////////////////////////////////////////////////<<<<<<<

    End Sub

    Friend Sub CancelarCarga()
        ' Cancels only while the current loader reports it is busy; the token it cancels is the
        ' one the current loader was built with.
        If ObjCargador.IsBusy Then SourceCancellationToken.Cancel()
    End Sub
#End Region

#Region "----OpenFolderDialog----"

    Public Sub ZOpenBusquedaFicherosDialog()
        ControlBusquedaFicheros.ZOpenBusquedaFicherosDialog()
    End Sub

#End Region

#Region "----Manejo de ficheros en el directorio pasado----"

    ''' <summary>
    ''' Clearing the data and unbinding the list box together leaves no stale thumbnails; e.Handled
    ''' stops the routed event from bubbling further.
    ''' </summary>
    Private Sub ControlBusquedaFicheros_ZBotonBorrarPulsado(sender As Object, e As System.Windows.RoutedEventArgs) Handles ControlBusquedaFicheros.ZBotonBorrarPulsado
        coleccionObservable.Clear()
        MyListBoxFotos.ItemsSource = Nothing
        e.Handled = True
    End Sub

#End Region

#Region "Proceso Búsqueda"

    ''' <summary>
    ''' Resets the search to a single directory without recursion, rejecting hidden, empty or
    ''' nonexistent directories and files while allowing drive roots and read-only entries; the
    ''' constructor calls it after InitializeComponent because it uses the named child control.
    ''' </summary>
    Public Sub ProcesoBusqueda()
        coleccionObservable.Clear()
        ControlBusquedaFicheros.ZDirectorioInicialString = String.Empty
        ControlBusquedaFicheros.ZOpcionesDeBusqueda.PermitirBusquedasRecursivasEnSubdirectorios = False
        ControlBusquedaFicheros.ZOpcionesDeBusqueda.PermitirDirectoriosOcultos = False
        ControlBusquedaFicheros.ZOpcionesDeBusqueda.PermitirDirectoriosVacios = False
        ControlBusquedaFicheros.ZOpcionesDeBusqueda.PermitirDirectoriosQueNoExistenEnDisco = False
        ControlBusquedaFicheros.ZOpcionesDeBusqueda.PermitirDirectoriosRaizDeUnidades = True
        ControlBusquedaFicheros.ZOpcionesDeBusqueda.PermitirDirectoriosReadOnly = True
        ControlBusquedaFicheros.ZOpcionesDeBusqueda.PermitirFicherosOcultos = False
        ControlBusquedaFicheros.ZOpcionesDeBusqueda.PermitirFicherosQueNoExistenEnDisco = False
        ControlBusquedaFicheros.ZOpcionesDeBusqueda.PermitirFicherosReadOnly = True
        ControlBusquedaFicheros.ZOpcionesDeBusqueda.PermitirFicherosVacios = False
    End Sub

    ''' <summary>
    ''' el usuario ha seleccionado un nuevo directorio, o el contador a llegado a cero
    ''' No se puede borrar una coleccion de WPFListBox directamente en el xmal, sin hacerlo por codigo detraz
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ControlBusquedaFicheros_ZTextDirectorioChanged(sender As Object, e As System.Windows.RoutedEventArgs) Handles ControlBusquedaFicheros.ZTextDirectorioChanged
        ' Any change of directory drops the current images, since they belong to the previous
        ' directory.
        coleccionObservable.Clear()
        MyListBoxFotos.ItemsSource = Nothing
        e.Handled = True
    End Sub
#End Region

#Region "---- ¿Contruye el objeto y lo iniciliza? ----"

    Public Sub New()
        InitializeComponent()
        ' Must follow InitializeComponent, which creates ControlBusquedaFicheros.
        ProcesoBusqueda()
    End Sub

#End Region

#Region "----Acciones de menu Nuevo Directorio----"

    ''' <summary>
    ''' Only clears the directory text and unbinds the list box; coleccionObservable itself is not
    ''' cleared here.
    ''' </summary>
    Public Sub AccionDeMenuNuevo()
        ControlBusquedaFicheros.ZDirectorioInicialString = String.Empty
        MyListBoxFotos.ItemsSource = Nothing
    End Sub
#End Region

#Region "Acciones Sobre los controles del Usuario"

    ''' <summary>
    ''' e: Evento para controlar el desencadenante
    ''' </summary>
    ''' <param name="args"></param>
    ''' <remarks></remarks>
    Private Sub MyListBoxFotos_SelectionChanged(sender As Object, args As System.Windows.Controls.SelectionChangedEventArgs) Handles MyListBoxFotos.SelectionChanged
        ' Mirrors the list box selection into the items' IsSelected flags, which
        ' SetInfoSeleccionados and the CanExecute tests count.
        For Each itemQuitado As ItemUnaImagen In args.RemovedItems
            itemQuitado.IsSelected = False
        Next
        For Each itemAñadido As ItemUnaImagen In args.AddedItems
            itemAñadido.IsSelected = True
        Next
        SetInfoSeleccionados()
        args.Handled = True
    End Sub

    Private Sub CheckBoxImagenSeleccionada_Checked(sender As Object, e As System.Windows.RoutedEventArgs)
        ' Works on the data item behind the clicked check box.
        Dim item As ItemUnaImagen = CType(CType(sender, FrameworkElement).DataContext, ItemUnaImagen)
        ' Returns when the check box has no DataContext; a DataContext of another type would make
        ' the CType above throw.
        If item Is Nothing Then Return
        ' Only the flag changes, so an item checked here is not selected in the list box and the
        ' two selections can differ.
        item.IsSelected = True
        SetInfoSeleccionados()
        e.Handled = True
    End Sub

    Private Sub CheckBoxImagenSeleccionada_Unchecked(sender As Object, e As System.Windows.RoutedEventArgs)
        ' Mirror of the Checked handler: clears the flag of the item bound to the check box and
        ' refreshes the counters.
        Dim item As ItemUnaImagen = CType(CType(sender, FrameworkElement).DataContext, ItemUnaImagen)
        If item Is Nothing Then Return
        item.IsSelected = False
        SetInfoSeleccionados()
        e.Handled = True
    End Sub
#End Region

#Region "---- Posibles acciones del Windows ----"

#Region "----Acciones varias ----"

    Private Sub Image_MouseDoubleClick(sender As Object, e As System.Windows.Input.MouseButtonEventArgs)
        ' Uses the list box's SelectedItem, not necessarily the image under the mouse, and does
        ' nothing when no item is selected.
        Dim item As ItemUnaImagen = CType(MyListBoxFotos.SelectedItem, ItemUnaImagen)
        If item Is Nothing Then Return
        ' The full path of the original file is handed to LanzarLinkProcessStartCqs, which is
        ' disposed once Execute returns.
        Using lanzador As New LanzarLinkProcessStartCqs(item.NombreFicheroORIGINAL.FullName)
            lanzador.Execute()
        End Using
    End Sub
#End Region

#End Region

#Region "----Acciones del menu de menu herramientas-Cambio de Nombre----"

    Friend Sub ExecuteButtonCambioDeNombre()
        ' The dialog gets the current collection to work on.
        Dim dialogo As New WindowHerramientaCambioNombreDialog With {.ZColeccionObservableOfItemUnaImagen = coleccionObservable}
        ' ShowDialog returns a nullable Boolean; If treats Nothing as False, so only a True result
        ' adopts the dialog's collection.
        If dialogo.ShowDialog() Then
            coleccionObservable = dialogo.ZColeccionObservableOfItemUnaImagen
            MyListBoxFotos.DataContext = coleccionObservable
            MyListBoxFotos.ItemsSource = Nothing
            ' Setting ItemsSource to Nothing first forces the list box to regenerate its items
            ' even when the same collection instance is assigned again.
            MyListBoxFotos.ItemsSource = coleccionObservable
        End If
        dialogo.Close()
        ' Whatever the dialog result, the selection is cleared and the counters refreshed.
        UnselectAll()
        SetInfoSeleccionados()
    End Sub

#End Region

#Region "----Acciones de menu principal"

    Public Sub ZExpandirContraerControlBusquedaFicheros()
        ControlBusquedaFicheros.ZExpandirContraerTextoInformacion()
    End Sub

#End Region

#Region "CrossControls"

    Private Sub ControlBusquedaFicheros_ZTaskCompletado(sender As Object, e As System.Windows.RoutedEventArgs) Handles ControlBusquedaFicheros.ZTaskCompletado
        ' The load returns at its first Await, so the binding below is done before the thumbnails
        ' exist; the loaded items are added to coleccionObservable later by the load's
        ' continuation.
        AccionProcesoCargaImagenesMiniaturaTask()
        MyListBoxFotos.DataContext = coleccionObservable
        MyListBoxFotos.ItemsSource = Nothing
        MyListBoxFotos.ItemsSource = coleccionObservable
        UnselectAll()
        SetInfoSeleccionados()
        e.Handled = True
    End Sub

#End Region

#Region "Zoom Slide control de la miniatura"

    Public Property ZTamañoMiniatura As Double
        Get
            ' Thumbnail size lives only in the slider; this property reads and writes its Value.
            Return sliderTamañoDiapositiva.Value
        End Get
        Set(value As Double)
            sliderTamañoDiapositiva.Value = value
        End Set
    End Property

#End Region

#Region "ComoBoxOrdenación"

    ''' <summary>
    ''' One handler serves both combo boxes, so a change in either re-sorts using the current values
    ''' of both.
    ''' </summary>
    Private Sub ComboBoxOrdenarPor1_SelectionChanged(sender As Object, e As System.Windows.Controls.SelectionChangedEventArgs) Handles ComboBoxOrdenarPor1.SelectionChanged, ComboBoxOrdenacionAscendente1.SelectionChanged

        Dim ordenarFotosPor As OrdenarFotosPorE = ComboBoxOrdenarPor1.ZValorEnumeracion
        Dim sortOrder As SortOrderE = ComboBoxOrdenacionAscendente1.ZValorEnumeracion

        ZExecuteOrdenacion(ordenarFotosPor, sortOrder)
        e.Handled = True
    End Sub

    Public Sub ZExecuteOrdenacion(OrdenarFotosPor As OrdenarFotosPorE, SortOrder As SortOrderE)
        ' The factory's result replaces the field, so the list box is rebound to it; sorting
        ' always ends with the selection cleared.
        coleccionObservable = ColeccionObservableFabricaOrdenaciones.OrdenarFactory(coleccionObservable, OrdenarFotosPor, SortOrder)
        MyListBoxFotos.DataContext = coleccionObservable
        MyListBoxFotos.ItemsSource = Nothing
        MyListBoxFotos.ItemsSource = coleccionObservable
        UnselectAll()
        SetInfoSeleccionados()
    End Sub
#End Region

#Region "---- SetInfoSeleccionados ----"

    Private Sub SetInfoSeleccionados()
        ' The selected count comes from the items' IsSelected flags, not from the list box
        ' selection.
        textBoxNumeroImagenesTotales.Text = CStr(coleccionObservable.Count)
        textBoxNumeroImagenesSeleccionadasListBox.Text = CStr(coleccionObservable.CountTodosLosFicherosSeleccionados())
    End Sub

#End Region

#Region "Ordenar por fechas"

    Private Sub ButtonOrdenarPorFechaCmd_Executed(sender As Object, e As System.Windows.Input.ExecutedRoutedEventArgs)
        ExecuteOrdenarPorFechas()
        e.Handled = True
    End Sub

    Private Sub ButtonOrdenarPorFechaCmd_CanExecute(sender As Object, e As System.Windows.Input.CanExecuteRoutedEventArgs)
        ' Enabled only while the list box shows at least one item.
        e.CanExecute = CanExecuteHayFotosEnElControl()
    End Sub

    Friend Function CanExecuteHayFotosEnElControl() As Boolean
        Dim hayFotos As Boolean = False
        ' Guards against the named list box not existing yet when CanExecute is queried; the test
        ' uses the list box's Items, not coleccionObservable.
        If MyListBoxFotos IsNot Nothing Then
            If MyListBoxFotos.Items.Count > 0 Then hayFotos = True
        End If
        Return hayFotos
    End Function

    Friend Sub ExecuteOrdenarPorFechas()
        ' No sort is done here directly: it happens through ComboBoxOrdenarPor1_SelectionChanged
        ' if setting ZValorEnumeracion changes a combo's selection, and setting both combos can
        ' sort twice, first with the old order.
        ComboBoxOrdenarPor1.ZValorEnumeracion = OrdenarFotosPorE.ExifFechaTomaImagen
        ComboBoxOrdenacionAscendente1.ZValorEnumeracion = SortOrderE.Ascendente
    End Sub

#End Region

#Region "Unselect All"

    Private Sub ButtonUnSelecctAllCmd_Executed(sender As Object, e As System.Windows.Input.ExecutedRoutedEventArgs)
        UnselectAll()
        e.Handled = True
    End Sub

    Private Sub ButtonUnSelecctAllCmd_CanExecute(sender As Object, e As System.Windows.Input.CanExecuteRoutedEventArgs)
        ' Enabled only while at least one item has its IsSelected flag set.
        e.CanExecute = CanExecuteHayFotosSeleccionadasEnElControl()
        e.Handled = True
    End Sub

    Friend Function CanExecuteHayFotosSeleccionadasEnElControl() As Boolean
        If coleccionObservable.CountTodosLosFicherosSeleccionados() = 0 Then
            Return False
        Else
            Return True
        End If
    End Function

    Friend Sub UnselectAll()
        ' Flags are cleared first, then the list box is rebound and its own selection cleared, so
        ' both selection stores end empty.
        coleccionObservable.UnSelectAll()
        MyListBoxFotos.DataContext = coleccionObservable
        MyListBoxFotos.ItemsSource = Nothing
        MyListBoxFotos.ItemsSource = coleccionObservable
        MyListBoxFotos.UnselectAll()
        SetInfoSeleccionados()
    End Sub

#End Region

#Region "---- Seleccionar Todos----"

    Private Sub ButtonSeleccionarTodoCmd_Executed(sender As Object, e As System.Windows.Input.ExecutedRoutedEventArgs)
        ExecuteSelectAll()
        e.Handled = True
    End Sub

    Private Sub ButtonSeleccionarTodoCmd_CanExecute(sender As Object, e As System.Windows.Input.CanExecuteRoutedEventArgs)
        e.CanExecute = CanExecuteHayFotosEnElControl()
        e.Handled = True
    End Sub

    Friend Sub ExecuteSelectAll()
        ' Sets every flag, rebinds, then selects every list box item; the resulting
        ' SelectionChanged sets the flags again, which leaves them unchanged.
        coleccionObservable.SelectAll()
        MyListBoxFotos.DataContext = coleccionObservable
        MyListBoxFotos.ItemsSource = Nothing
        MyListBoxFotos.ItemsSource = coleccionObservable
        MyListBoxFotos.SelectAll()
        SetInfoSeleccionados()
    End Sub

    ''' <summary>
    ''' Invierte la selección
    ''' </summary>
    ''' <remarks></remarks>
    Friend Sub ExecuteInvertirSeleccion()
        ' The inversion is based on the list box's SelectedItems, so an item selected only through
        ' its check box counts as unselected here.
        Dim listaNoSeleccionados As New List(Of ItemUnaImagen)
        For Each item As ItemUnaImagen In MyListBoxFotos.Items
            If MyListBoxFotos.SelectedItems.Contains(item) Then
            Else
                listaNoSeleccionados.Add(item)
            End If
        Next
        ' Clear and each Add raise SelectionChanged, so MyListBoxFotos_SelectionChanged updates
        ' the IsSelected flags as the selection is rebuilt; adding to SelectedItems requires the
        ' list box to allow multiple selection.
        MyListBoxFotos.SelectedItems.Clear()
        For Each itemNoSeleccionado In listaNoSeleccionados
            MyListBoxFotos.SelectedItems.Add(itemNoSeleccionado)
        Next
        SetInfoSeleccionados()
    End Sub
#End Region

#Region "Seleccionar Todas las imagenes Raw"

    Friend Sub ExecuteSeleccionarSoloImagenesJPG()
        Dim listaJpg As New List(Of ItemUnaImagen)
        For i As Integer = 0 To MyListBoxFotos.Items.Count - 1
            Dim item As ItemUnaImagen = CType(MyListBoxFotos.Items.GetItemAt(i), ItemUnaImagen)
            ' Extension includes the leading dot and is lowercased, so "IMG_0001.JPEG" gives
            ' ".jpeg" and matches; a file without extension gives an empty string and is skipped.
            Dim extension As String = item.NombreFicheroORIGINAL.Extension.ToLowerInvariant()
            If extension = ".jpg" OrElse extension = ".jpeg" Then listaJpg.Add(item)
        Next
        ' The JPG items replace the whole previous selection rather than being added to it.
        MyListBoxFotos.SelectedItems.Clear()
        For Each itemJpg In listaJpg
            MyListBoxFotos.SelectedItems.Add(itemJpg)
        Next
        SetInfoSeleccionados()
    End Sub

#End Region

#Region "---- Seleccionar Raw----"

    Friend Sub ExecuteSeleccionarSoloImagenesRAW()
        Dim listaRaw As New List(Of ItemUnaImagen)
        For i As Integer = 0 To MyListBoxFotos.Items.Count - 1
            Dim item As ItemUnaImagen = CType(MyListBoxFotos.Items.GetItemAt(i), ItemUnaImagen)
            Dim extension As String = item.NombreFicheroORIGINAL.Extension.ToLowerInvariant()
            ' Same matching as for JPG, e.g. "DSC01.ARW" gives ".arw" and is selected; only .cr2,
            ' .raw and .arw count.
            If extension = ".cr2" OrElse extension = ".raw" OrElse extension = ".arw" Then listaRaw.Add(item)
        Next
        MyListBoxFotos.SelectedItems.Clear()
        For Each itemRaw In listaRaw
            MyListBoxFotos.SelectedItems.Add(itemRaw)
        Next
        SetInfoSeleccionados()
    End Sub

#End Region

#Region "Boton Cambio de Nombre"

    Private Sub ButtonCambioDeNombreCmd_Executed(sender As Object, e As System.Windows.Input.ExecutedRoutedEventArgs)
        ExecuteButtonCambioDeNombre()
        e.Handled = True
    End Sub

    Private Sub ButtonCambioDeNombreCmd_CanExecute(sender As Object, e As System.Windows.Input.CanExecuteRoutedEventArgs)
        ' Rename is allowed only when at least one item has its IsSelected flag set.
        If coleccionObservable.CountTodosLosFicherosSeleccionados() = 0 Then
            e.CanExecute = False
        Else
            e.CanExecute = True
        End If
        e.Handled = True
    End Sub

#End Region

#Region "----Expandir Contraer----"

    Public Sub ZExpandirContraerBarraBotones()
        ' Any state other than Visible, including Hidden, switches the bar to Visible; the other
        ' branch always collapses rather than hides it.
        If LineaBotonesTrabajos.Visibility = System.Windows.Visibility.Visible Then
            LineaBotonesTrabajos.Visibility = System.Windows.Visibility.Collapsed
        Else
            LineaBotonesTrabajos.Visibility = System.Windows.Visibility.Visible
        End If
    End Sub

    Private Sub BotonExpandirBarraBotonesCmd_Executed(sender As Object, e As System.Windows.Input.ExecutedRoutedEventArgs)

        ZExpandirContraerBarraBotones()
        e.Handled = True
    End Sub

    Private Sub BotonExpandirBarraBotonesCmd_CanExecute(sender As Object, e As System.Windows.Input.CanExecuteRoutedEventArgs)

        ' Always enabled; e.Handled stops other handlers from changing the answer.
        e.CanExecute = True
        e.Handled = True

    End Sub

#End Region

#Region "----Expandir contraer----"

    Public Sub ZExpandirContraerBarraStatus()
        ' Same toggle as the button bar, applied to the status group that shows the counters.
        If GroupBoxConNumeros.Visibility = System.Windows.Visibility.Visible Then
            GroupBoxConNumeros.Visibility = System.Windows.Visibility.Collapsed
        Else
            GroupBoxConNumeros.Visibility = System.Windows.Visibility.Visible
        End If
    End Sub

    Private Sub BotonExpandirBarraStatusCmd_Executed(sender As Object, e As System.Windows.Input.ExecutedRoutedEventArgs)
        ZExpandirContraerBarraStatus()
        e.Handled = True
    End Sub

    Private Sub BotonExpandirBarraStatusCmd_CanExecute(sender As Object, e As System.Windows.Input.CanExecuteRoutedEventArgs)
        e.CanExecute = True
        e.Handled = True
    End Sub

#End Region

#Region "LifeCicle"

    Private Sub MainWindow_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized
        ' Settings are applied as soon as the control finishes initializing.
        LeerDatosDeIni()
    End Sub

    Public Sub LeerDatosDeIni()
        Try
            ' The INI name is the module's file name without extension, e.g. module "Rename.exe"
            ' gives "Rename", and the section is the declaring type name, "Uc_02MainAplicacion".
            Dim nombreFicheroIni As String = System.IO.Path.GetFileNameWithoutExtension(System.Reflection.MethodBase.GetCurrentMethod().Module.Name)
            Dim seccion As String = System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name
            ' The child search control reads its own settings before this control's keys.
            ControlBusquedaFicheros.LeerDatosDeIni()
            Using ini As New IniFile(nombreFicheroIni)
                ' The third argument is the default passed for each key: size 200, "None" for both
                ' combo boxes, 0 for both bars.
                sliderTamañoDiapositiva.Value = ini.GetDouble(seccion, "SliderTamañoDiapositiva", 200)
                ComboBoxOrdenarPor1.ZTextoSelectedItem = ini.GetString(seccion, "ComboBoxOrdenarPor", "None")
                ComboBoxOrdenacionAscendente1.ZTextoSelectedItem = ini.GetString(seccion, "ComboBoxOrdenacionAscendente", "None")
                ' Stored codes map 0 to Visible, 1 to Hidden and 2 to Collapsed; any other value
                ' falls back to Visible.
                Dim barraBotones As Integer = ini.GetInt32(seccion, "BarraBotonesExpandirContraer", 0)
                Select Case barraBotones
                    Case 0
                        LineaBotonesTrabajos.Visibility = System.Windows.Visibility.Visible
                    Case 1
                        LineaBotonesTrabajos.Visibility = System.Windows.Visibility.Hidden
                    Case 2
                        LineaBotonesTrabajos.Visibility = System.Windows.Visibility.Collapsed
                    Case Else
                        LineaBotonesTrabajos.Visibility = System.Windows.Visibility.Visible
                End Select
                Dim barraEstado As Integer = ini.GetInt32(seccion, "BarraEstadoExpandirContraer", 0)
                Select Case barraEstado
                    Case 0
                        GroupBoxConNumeros.Visibility = System.Windows.Visibility.Visible
                    Case 1
                        GroupBoxConNumeros.Visibility = System.Windows.Visibility.Hidden
                    Case 2
                        GroupBoxConNumeros.Visibility = System.Windows.Visibility.Collapsed
                    Case Else
                        GroupBoxConNumeros.Visibility = System.Windows.Visibility.Visible
                End Select
            End Using
        Catch ex As Exception
            Using MyStringWriter As New StringWriter()
                MyStringWriter.WriteLine("---")
                MyStringWriter.WriteLine("Ocurrió durante el proceso de Lectura de datos de 'INI' ")
                MyStringWriter.WriteLine(ex.Message)
                MyStringWriter.WriteLine(" /Eof")
                MyStringWriter.Flush()
                ' The failure is not swallowed: it is rethrown with a framed message and the
                ' original exception as inner exception.
                Throw New Exception(MyStringWriter.ToString(), ex)
            End Using
        End Try
    End Sub

    Public Sub GuardarDatosEnIni()
        Dim nombreFicheroIni, seccion As String
        Dim barraBotones, barraEstado As Integer
        Try
            ' Same file and section naming as LeerDatosDeIni, so both methods read and write the
            ' same keys.
            nombreFicheroIni = System.IO.Path.GetFileNameWithoutExtension(System.Reflection.MethodBase.GetCurrentMethod().Module.Name)
            seccion = System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name
            ControlBusquedaFicheros.GuardarDatosEnIni()
            Using ini As New IniFile(nombreFicheroIni)
                ini.WriteValue(seccion, "SliderTamañoDiapositiva", sliderTamañoDiapositiva.Value)
                ini.WriteValue(seccion, "ComboBoxOrdenarPor", ComboBoxOrdenarPor1.ZTextoSelectedItem)
                ini.WriteValue(seccion, "ComboBoxOrdenacionAscendente", ComboBoxOrdenacionAscendente1.ZTextoSelectedItem)
                ' Reverse of the mapping in LeerDatosDeIni; Visibility has only these three
                ' values, so barraBotones is always assigned.
                Select Case LineaBotonesTrabajos.Visibility
                    Case System.Windows.Visibility.Visible
                        barraBotones = 0
                    Case System.Windows.Visibility.Hidden
                        barraBotones = 1
                    Case System.Windows.Visibility.Collapsed
                        barraBotones = 2
                End Select
                ini.WriteValue(seccion, "BarraBotonesExpandirContraer", barraBotones)
                ' The Info keys store the readable name next to the numeric code; LeerDatosDeIni
                ' reads back only the numeric keys.
                ini.WriteValue(seccion, "BarraBotonesExpandirContraerInfo", LineaBotonesTrabajos.Visibility.ToString())
                Select Case GroupBoxConNumeros.Visibility
                    Case System.Windows.Visibility.Visible
                        barraEstado = 0
                    Case System.Windows.Visibility.Hidden
                        barraEstado = 1
                    Case System.Windows.Visibility.Collapsed
                        barraEstado = 2
                End Select
                ini.WriteValue(seccion, "BarraEstadoExpandirContraer", barraEstado)
                ini.WriteValue(seccion, "BarraEstadoExpandirContraerInfo", GroupBoxConNumeros.Visibility.ToString())
                ' Flush writes the values out before the IniFile is disposed.
                ini.Flush()
            End Using
        Catch ex As Exception
            Using MyStringWriter As New StringWriter()
                MyStringWriter.WriteLine("---")
                MyStringWriter.WriteLine("Ocurrió durante el proceso de escritura de datos de 'INI' ")
                MyStringWriter.WriteLine(ex.Message)
                MyStringWriter.WriteLine(" /Eof")
                MyStringWriter.Flush()
                ' As when reading, errors are wrapped with the original exception and rethrown to
                ' the caller.
                Throw New Exception(MyStringWriter.ToString(), ex)
            End Using
        End Try
    End Sub

#End Region

End Class
