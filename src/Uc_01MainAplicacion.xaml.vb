#Region "Imports"
Option Strict On
Option Explicit On
Option Infer Off

Imports System.ComponentModel
Imports System.Globalization
Imports System.IO
Imports System.Threading
Imports System.Windows
Imports System.Windows.Controls
Imports Dll_Wpf_UC_Libreria_2020
Imports Dll_Wpf_UC_Libreria_2020.Util.Ini
Imports Dll_Wpf_UC_Libreria_2020.Util.Lanzar
Imports Dll_Wpf_UC_Libreria_2020.Util.Numeros
Imports H_RenameImagenes2021.LayerModelo

#End Region

''' <summary>
''' User control that hosts the folder search, the thumbnail list, sorting, selection and the batch
''' rename dialog. Several handlers below replace coleccionObservable, so every place that shows it
''' rebinds MyListBoxFotos afterwards.
''' </summary>
Class Uc_01MainAplicacion

#Region "Field (atributes)"

    Friend coleccionObservable As New ColeccionObservableOfItemUnaImagen

    #End Region

#Region "Métodos INICH"

    Private Sub MainWindow_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized
        ' Runs on Initialized, after InitializeComponent has set the named controls, so stored
        ' values can be pushed into the slider and combo boxes.
        LeerDatosDeIni()
    End Sub

    Public Sub LeerDatosDeIni()

        Try

            ' The INI file name is the module name without its extension, and the section is this
            ' type's name. For example, a module named App.exe gives the file name App.
            ' GuardarDatosEnIni derives the same two names, so reads and writes meet in the same
            ' section.
            Dim NombreFichero As String = Path.GetFileNameWithoutExtension(Reflection.MethodBase.GetCurrentMethod.Module.Name)
            Dim NombreSeccion As String = Reflection.MethodBase.GetCurrentMethod.DeclaringType.Name

            ' The search control reads its own settings before this control's keys are read.
            Me.ControlBusquedaFicheros.LeerDatosDeIni()

            Using MyIni As New IniFile(NombreFichero)

                ' Defaults to 200 when the key is missing. The slider's XAML range of 25 to 400
                ' limits what is actually shown.
                sliderTamañoDiapositiva.Value = MyIni.GetDouble(NombreSeccion, "SliderTamañoDiapositiva", 200)

                ComboBoxOrdenarPor1.ZTextoSelectedItem = MyIni.GetString(NombreSeccion, "ComboBoxOrdenarPor", "None")
                ComboBoxOrdenacionAscendente1.ZTextoSelectedItem = MyIni.GetString(NombreSeccion, "ComboBoxOrdenacionAscendente", "None")

            End Using

        Catch ex As Exception

            ' The message is wrapped and rethrown with the original exception kept as the inner
            ' exception, so callers see both.
            Using sw As New StringWriter()
                sw.WriteLine("---")
                sw.WriteLine("Ocurrió durante el proceso de Lectura de datos de 'INI' ")
                sw.WriteLine(ex.Message)
                sw.WriteLine(" /Eof")
                sw.Flush()
                Throw New Exception(sw.ToString, ex)
            End Using

        End Try

    End Sub

    Public Sub GuardarDatosEnIni()

        Try

            Dim NombreFichero As String = Path.GetFileNameWithoutExtension(Reflection.MethodBase.GetCurrentMethod.Module.Name)
            Dim NombreSeccion As String = Reflection.MethodBase.GetCurrentMethod.DeclaringType.Name

            Me.ControlBusquedaFicheros.GuardarDatosEnIni()

            Using MyIni As New IniFile(NombreFichero)

                MyIni.WriteValue(NombreSeccion, "SliderTamañoDiapositiva", sliderTamañoDiapositiva.Value)

                MyIni.WriteValue(NombreSeccion, "ComboBoxOrdenarPor", ComboBoxOrdenarPor1.ZTextoSelectedItem)
                MyIni.WriteValue(NombreSeccion, "ComboBoxOrdenacionAscendente", ComboBoxOrdenacionAscendente1.ZTextoSelectedItem)

                MyIni.Flush()

            End Using

        Catch ex As Exception

            Using sw As New StringWriter()
                sw.WriteLine("---")
                sw.WriteLine("Ocurrió durante el proceso de escritura de datos de 'INI' ")
                sw.WriteLine(ex.Message)
                sw.WriteLine(" /Eof")
                sw.Flush()
                Throw New Exception(sw.ToString, ex)
            End Using

        End Try

    End Sub

#End Region

    Private Sub Image_MouseDoubleClick(sender As Object, e As Input.MouseButtonEventArgs)

        Dim MyItemUnaImagen As ItemUnaImagen = CType(MyListBoxFotos.SelectedItem, ItemUnaImagen)

        If MyItemUnaImagen Is Nothing Then Exit Sub

        ' Opens the item selected in the list, not necessarily the one under the mouse. Nothing
        ' happens when no item is selected.
        Using lanzador As New LanzarLinkProcessStartCqs(MyItemUnaImagen.NombreFicheroORIGINAL.FullName)
            lanzador.Execute()
        End Using

    End Sub

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        ProcesoBusqueda()

    End Sub

    Public Sub AccionDeMenuNuevo()

        ControlBusquedaFicheros.ZDirectorioInicialString = String.Empty
        MyListBoxFotos.ItemsSource = Nothing

    End Sub

#Region " Proceso Buscar "

    ''' <summary>
    ''' Progress(Of T) captures the synchronization context of the thread that creates it, so
    ''' reports from the background load arrive on the thread that built this control. That is why
    ''' the callback can write to controls directly.
    ''' </summary>
    Private ReadOnly Progress As New Progress(Of Dll_Wpf_UC_Libreria_2020.Util.Numeros.PorcentajeRealizadoEventArgs)(
    Sub(percentaje As Dll_Wpf_UC_Libreria_2020.Util.Numeros.PorcentajeRealizadoEventArgs)
        ControlBusquedaFicheros.ZAccesoProgressBar.Value = CDbl(percentaje.ProcentajeRealizado)
        ControlBusquedaFicheros.ZAccesoTextBoxInformacionText = percentaje.Identificador
        ControlBusquedaFicheros.ZAccesoTextBoxInformacionText &= Environment.NewLine
        ControlBusquedaFicheros.ZAccesoTextBoxInformacionText &= percentaje.TiempoRestanteParaAcabarToString
    End Sub)

    Private SourceCancellationToken As New CancellationTokenSource
    Private TokenCancellation As CancellationToken = SourceCancellationToken.Token
    Private ObjCargador As ItemUnaImagenCargaDatosDirectorTask = ItemUnaImagenCargaDatosDirectorTask.CreateNew

    ''' <summary>
    ''' Called from the constructor after InitializeComponent, because it uses
    ''' ControlBusquedaFicheros, which only exists after that call.
    ''' </summary>
    Public Sub ProcesoBusqueda()

        ' borramos el anterior proceso de búsqueda
        coleccionObservable.Clear()

        ' Pedimos que se pueda buscar en todas las Unidades de disco
        ControlBusquedaFicheros.ZDirectorioInicialString = String.Empty

        ' Seleccionamos algunas opciones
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

    Private Sub ControlBusquedaFicheros_ZTextDirectorioChanged(sender As Object, e As RoutedEventArgs) Handles ControlBusquedaFicheros.ZTextDirectorioChanged

        ' Como quiere cambiar la ruta, quitamos las imágenes del directorio anterior...
        coleccionObservable.Clear()

        ' Ordenamos el control que las devuelve
        MyListBoxFotos.ItemsSource = Nothing

        ' Confirmamos que el evento lo estamos gestionando
        e.Handled = True

    End Sub

    Private Sub ControlBusquedaFicheros_ZBotonBorrarPulsado(sender As Object, e As RoutedEventArgs) Handles ControlBusquedaFicheros.ZBotonBorrarPulsado

        ' Quitamos de la memoria todas las imágenes anteriormente cargadas    
        coleccionObservable.Clear()

        ' Ordenamos el control que las devuelve
        MyListBoxFotos.ItemsSource = Nothing

        ' Confirmamos que el evento lo estamos gestionando
        e.Handled = True

    End Sub

    Private Sub ControlBusquedaFicheros_ZTaskCompletado(sender As Object, e As RoutedEventArgs) Handles ControlBusquedaFicheros.ZTaskCompletado

        ' Cargamos las imagenes en miniatura
        ' ---------------------------------------------------
        AccionProcesoCargaImagenesMiniaturaTask()

        ' Actualizamos el control que devuelve estas
        MyListBoxFotos.DataContext = coleccionObservable
        ' Setting ItemsSource to Nothing first forces the ListBox to rebind even when the same
        ' collection instance is assigned again.
        MyListBoxFotos.ItemsSource = Nothing
        MyListBoxFotos.ItemsSource = coleccionObservable
        UnselectAll()
        SetInfoSeleccionados()

        'Confirmamos que este evento lo estamos gestionando
        e.Handled = True

    End Sub

    Private Async Sub AccionProcesoCargaImagenesMiniaturaTask()

        Try

            ' A load still running from an earlier search is cancelled first. Each load gets a new
            ' token source, so earlier cancellation state does not carry over.
            If ObjCargador.IsBusy Then SourceCancellationToken.Cancel()
            SourceCancellationToken = New CancellationTokenSource
            TokenCancellation = SourceCancellationToken.Token

            ControlBusquedaFicheros.ZAccesoTextBoxInformacionText = "[Carga imágenes miniatura] Iniciando el proceso....  Espera"

            ObjCargador = New ItemUnaImagenCargaDatosDirectorTask(ControlBusquedaFicheros.ZColeccionObservableFicherosEncontradosFI, Progress, TokenCancellation)
            ObjCargador.SeEscribeElLog = True
            ' This run keeps its own loader and token source: a later search replaces the fields.
            Dim cargador As ItemUnaImagenCargaDatosDirectorTask = ObjCargador, fuente As CancellationTokenSource = SourceCancellationToken

            ' The loader runs on a thread-pool thread to keep the UI responsive. Code after the
            ' Await continues on the UI thread, so it can touch controls and the collection.
            Await Task.Run(Sub() cargador.ExecuteTrabajo())

            ' The outcome is read from the loader's own TaskStatus property, not from the awaited
            ' task.
            Select Case cargador.TaskStatus

                Case TaskStatus.RanToCompletion

                    ControlBusquedaFicheros.ZAccesoTextBoxInformacionText = "[Carga imágenes miniatura] ¡¡ Hecho!!"

                    ' Cleared first so that repeated loads do not duplicate items.
                    coleccionObservable.Clear()

                    For Each MyItem As ItemUnaImagen In cargador.ListaItemUnaImagenFinal
                        coleccionObservable.Add(MyItem)
                    Next

                Case TaskStatus.Faulted

                    ' A Faulted status with an empty result is reported as "no file found" rather
                    ' than as an error.
                    If cargador.ListaItemUnaImagenFinal.Count = 0 Then
                        ControlBusquedaFicheros.ZAccesoTextBoxInformacionText = "[Carga imágenes miniatura] -Proceso terminado"
                        ControlBusquedaFicheros.ZAccesoTextBoxInformacionText &= Environment.NewLine
                        ControlBusquedaFicheros.ZAccesoTextBoxInformacionText &= "No se ha encontrado ningún fichero en el directorio"
                    Else
                        ControlBusquedaFicheros.ZAccesoTextBoxInformacionText = "error no controlado"
                        WpfLanzarNotepad.MostarTextoToNotePad(cargador.MyResultadoValidacionPersonalizada.DescripcionProblema)
                        My.Application.WriteEntryError(cargador.MyResultadoValidacionPersonalizada.DescripcionProblema)
                    End If

                Case TaskStatus.Canceled

                    ' Appends to whatever progress text is already shown.
                    ControlBusquedaFicheros.ZAccesoTextBoxInformacionText &= "Cancelado por el usuario"
                    ControlBusquedaFicheros.ZAccesoTextBoxInformacionText &= Environment.NewLine

                Case Else

                    Dim MensajeError As String

                    Using sw As New StringWriter(CultureInfo.CurrentCulture)
                        sw.WriteLine("----")
                        sw.WriteLine("ERROR {0} > {1} > {2}", Reflection.MethodBase.GetCurrentMethod.Module.Name, Reflection.MethodBase.GetCurrentMethod.DeclaringType.Name, Reflection.MethodBase.GetCurrentMethod.Name)
                        sw.WriteLine("Problema detectado: ")
                        sw.WriteLine("El proceso Task no actualiza correctamente la variable TaskStatus")
                        sw.WriteLine("Valor recibido: [{0}]", cargador.TaskStatus)
                        sw.WriteLine("-------------")
                        sw.WriteLine(cargador.ToInforme())
                        sw.WriteLine("/ Eof")
                        sw.Flush()
                        MensajeError = sw.ToString
                    End Using

                    ' Thrown inside the Try, so it ends up in the Catch below, which shows and
                    ' logs it.
                    Throw New Exception(MensajeError)

            End Select

            fuente.Dispose()

        Catch ex As Exception

            WpfLanzarNotepad.MostarTextoToNotePad(ex.Message)
            My.Application.WriteEntryError(ex.Message)

        End Try

        ' Outside the Try, so the count is refreshed after success and after failure alike.
        SetInfoSeleccionados()

    End Sub

    ''' <summary>
    ''' Keeps each item's IsSelected flag in step with the ListBox selection. Removed items are
    ''' processed before added ones, so an item that appears in both lists ends up selected.
    ''' </summary>
    Private Sub MyListBoxFotos_SelectionChanged(sender As Object, args As SelectionChangedEventArgs) Handles MyListBoxFotos.SelectionChanged

        ' (selectionChangedCs en español)
        ' The tunnel technique can be applied to the SelectionChanged event of the ListBox 
        ' used in this example. This event provides SelectionChangedEventArgs as a Bubbled event 
        ' that arrives through Tunneling. Selection in our example custom control is a state shared
        ' among all the items. Therefore, to deselect the items, first, the removed items are processed in
        ' the SelectionChanged event handler. To get the tunneling behavior, we override 
        ' the event handler in the UserControl that hosts the ListBox. The following method code 
        ' sets the IsSelected property of the ListBoxItem containing the removed data items
        ' to false.

        For Each itemBeingUnselected As ItemUnaImagen In args.RemovedItems
            itemBeingUnselected.IsSelected = False
        Next

        For Each itemBeingSelected As ItemUnaImagen In args.AddedItems
            itemBeingSelected.IsSelected = True
        Next

        SetInfoSeleccionados()

        args.Handled = True

    End Sub

    Private Sub CheckBoxImagenSeleccionada_Checked(sender As Object, e As RoutedEventArgs)

        ' Acts on the item whose check box raised the event, not on the ListBox's SelectedItem.
        Dim ObjItemUnaImagen As ItemUnaImagen = CType(CType(sender, FrameworkElement).DataContext, ItemUnaImagen)

        If ObjItemUnaImagen Is Nothing Then Exit Sub

        ObjItemUnaImagen.IsSelected = True
        SetInfoSeleccionados()

        ' Confirmamos que el evento lo estamos gestionando
        e.Handled = True

    End Sub

    Private Sub CheckBoxImagenSeleccionada_Unchecked(sender As Object, e As RoutedEventArgs)

        Dim ObjItemUnaImagen As ItemUnaImagen = CType(CType(sender, FrameworkElement).DataContext, ItemUnaImagen)

        If ObjItemUnaImagen Is Nothing Then Exit Sub

        ObjItemUnaImagen.IsSelected = False
        SetInfoSeleccionados()

        ' Confirmamos que el evento lo estamos gestionando
        e.Handled = True

    End Sub

    Private Sub SetInfoSeleccionados()
        ' Writes the total number of items, whether or not any are selected.
        textBoxNumeroImagenesTotales.Text = CStr(coleccionObservable.Count)
    End Sub

#End Region

#Region " Ordenar Por Fechas "

    Private Sub ButtonOrdenarPorFechaCmd_Executed(sender As Object, e As Input.ExecutedRoutedEventArgs)

        ExecuteOrdenarPorFechas()

        ' Confirmamos que el evento lo estamos gestionando
        e.Handled = True

    End Sub

    Private Sub ButtonOrdenarPorFechaCmd_CanExecute(sender As Object, e As Input.CanExecuteRoutedEventArgs)

        e.CanExecute = CanExecuteHayFotosEnElControl()

    End Sub


    Friend Function CanExecuteHayFotosEnElControl() As Boolean

        Dim MyReturn As Boolean = False

        If MyListBoxFotos IsNot Nothing Then
            If MyListBoxFotos.Items.Count > 0 Then
                MyReturn = True
            End If
        End If

        Return MyReturn

    End Function

    Friend Sub ExecuteOrdenarPorFechas()

        ' Ordenamos las imagenes por fechas de Toma EXIF (si existe ese dato)
        ComboBoxOrdenarPor1.ZValorEnumeracion = OrdenarFotosPorE.ExifFechaTomaImagen

        ComboBoxOrdenacionAscendente1.ZValorEnumeracion = SortOrderE.Ascendente

    End Sub
#End Region

#Region " UnSelectAll "

    Private Sub ButtonUnSelecctAllCmd_Executed(sender As Object, e As Input.ExecutedRoutedEventArgs)

        UnselectAll()

        ' Confirmamos que el evento lo estamos gestionando
        e.Handled = True

    End Sub

    Private Sub ButtonUnSelecctAllCmd_CanExecute(sender As Object, e As Input.CanExecuteRoutedEventArgs)

        e.CanExecute = CanExecuteHayFotosSeleccionadasEnElControl()

        ' Confirmamos que el evento lo estamos gestionando
        e.Handled = True

    End Sub


    Friend Function CanExecuteHayFotosSeleccionadasEnElControl() As Boolean

        ' Counts items by their IsSelected flag, not by the ListBox selection.
        If coleccionObservable.CountTodosLosFicherosSeleccionados = 0 Then
            Return False
        Else
            Return True
        End If

    End Function

    Friend Sub UnselectAll()

        coleccionObservable.UnSelectAll()

        ' Actualizamos el control que devuelve estas
        MyListBoxFotos.DataContext = coleccionObservable
        MyListBoxFotos.ItemsSource = Nothing
        MyListBoxFotos.ItemsSource = coleccionObservable
        ' Clears the ListBox selection after the item flags have been reset and the list has been
        ' rebound.
        MyListBoxFotos.UnselectAll()
        SetInfoSeleccionados()

    End Sub

#End Region

#Region " SelectAll "

    Private Sub ButtonSeleccionarTodoCmd_Executed(sender As Object, e As Input.ExecutedRoutedEventArgs)

        ExecuteSelectAll()

        ' Confirmamos que el evento lo estamos gestionando
        e.Handled = True

    End Sub


    Private Sub ButtonSeleccionarTodoCmd_CanExecute(sender As Object, e As Input.CanExecuteRoutedEventArgs)

        e.CanExecute = CanExecuteHayFotosEnElControl()
        e.Handled = True

    End Sub

    Friend Sub ExecuteSelectAll()

        coleccionObservable.SelectAll()

        ' Actualizamos el control que devuelve estas
        MyListBoxFotos.DataContext = coleccionObservable
        MyListBoxFotos.ItemsSource = Nothing
        MyListBoxFotos.ItemsSource = coleccionObservable
        MyListBoxFotos.SelectAll()
        SetInfoSeleccionados()

    End Sub
#End Region

#Region " Invertir Selección "

    Friend Sub ExecuteInvertirSeleccion()

        Dim NewSelectedItems As New List(Of ItemUnaImagen)

        ' The complement has to be collected before SelectedItems.Clear, because after clearing
        ' every item would count as unselected.
        For Each Item As ItemUnaImagen In MyListBoxFotos.Items
            If Not MyListBoxFotos.SelectedItems.Contains(Item) Then
                NewSelectedItems.Add(Item)
            End If
        Next

        ' Clear and each Add raise SelectionChanged, which updates the items' IsSelected flags.
        MyListBoxFotos.SelectedItems.Clear()

        For Each Item As ItemUnaImagen In NewSelectedItems
            MyListBoxFotos.SelectedItems.Add(Item)
        Next

        ' Actualizamos el control que devuelve estas
        SetInfoSeleccionados()

    End Sub

#End Region

#Region " Seleccionar Solo Imagenes JPG "

    Friend Sub ExecuteSeleccionarSoloImagenesJPG()

        Dim NewSelectedItems As New List(Of ItemUnaImagen)

        For i As Integer = 0 To MyListBoxFotos.Items.Count - 1

            Dim MyItem As ItemUnaImagen = CType(MyListBoxFotos.Items.GetItemAt(i), ItemUnaImagen)

            ' The comparison ignores case, so a file ending in .JPG matches too.
            If MyItem.NombreFicheroORIGINAL.Extension.ToLowerInvariant() = ".jpg" OrElse
               MyItem.NombreFicheroORIGINAL.Extension.ToLowerInvariant() = ".jpeg" Then

                NewSelectedItems.Add(MyItem)

            End If

        Next

        MyListBoxFotos.SelectedItems.Clear()

        For Each item As ItemUnaImagen In NewSelectedItems
            MyListBoxFotos.SelectedItems.Add(item)
        Next

        ' Actualizamos el control que devuelve estas
        SetInfoSeleccionados()

    End Sub

#End Region

#Region " Seleccionar Solo Imagenes RAW "

    Friend Sub ExecuteSeleccionarSoloImagenesRAW()

        Dim NewSelectedItems As New List(Of ItemUnaImagen)

        For i As Integer = 0 To MyListBoxFotos.Items.Count - 1

            Dim MyItem As ItemUnaImagen = CType(MyListBoxFotos.Items.GetItemAt(i), ItemUnaImagen)

            ' True for .cr2, .raw and .arw in any case. For example, ".CR2" makes the inner AndAlso
            ' False, and Not turns that into True.
            If Not (MyItem.NombreFicheroORIGINAL.Extension.ToLowerInvariant() <> ".cr2" AndAlso
               MyItem.NombreFicheroORIGINAL.Extension.ToLowerInvariant() <> ".raw") OrElse
               MyItem.NombreFicheroORIGINAL.Extension.ToLowerInvariant() = ".arw" Then

                NewSelectedItems.Add(MyItem)

            End If

        Next

        MyListBoxFotos.SelectedItems.Clear()

        For Each item As ItemUnaImagen In NewSelectedItems
            MyListBoxFotos.SelectedItems.Add(item)
        Next

        ' Actualizamos el control que devuelve estas
        SetInfoSeleccionados()

    End Sub

#End Region

#Region " Herramienta Cambio de Nombre "

#Region " From ToolBar "

    Private Sub ButtonCambioDeNombreCmd_Executed(sender As Object, e As Input.ExecutedRoutedEventArgs)

        ExecuteButtonCambioDeNombre()

        ' Confirmamos que el evento lo estamos gestionando
        e.Handled = True

    End Sub

#End Region

#Region " FromUnaImagen "

    Private Sub ButtonCambioDeNombreCmd_CanExecute(sender As Object, e As Input.CanExecuteRoutedEventArgs)

        ' Renaming is enabled only while at least one item has IsSelected set.
        If coleccionObservable.CountTodosLosFicherosSeleccionados = 0 Then
            e.CanExecute = False
        Else
            e.CanExecute = True
        End If

        ' Confirmamos que el evento lo estamos gestionando
        e.Handled = True

    End Sub

#End Region

#End Region

    Friend Sub ExecuteButtonCambioDeNombre()

        ' The dialog receives the same collection instance. If it returns True, the field is
        ' replaced with whatever collection the dialog exposes.
        Dim MyNuevoDialogoHerramientaCambioNombre As New WindowHerramientaCambioNombreDialog() With {.ZColeccionObservableOfItemUnaImagen = coleccionObservable}

        If MyNuevoDialogoHerramientaCambioNombre.ShowDialog = True Then
            ' Guardamos los resultados
            coleccionObservable = MyNuevoDialogoHerramientaCambioNombre.ZColeccionObservableOfItemUnaImagen

            ' Actualizamos el control que devuelve estas
            MyListBoxFotos.DataContext = coleccionObservable
            MyListBoxFotos.ItemsSource = Nothing
            MyListBoxFotos.ItemsSource = coleccionObservable
        End If

        MyNuevoDialogoHerramientaCambioNombre.Close()
        ' Runs whatever the dialog returned, so the selection is always cleared after renaming.
        UnselectAll()
        SetInfoSeleccionados()

    End Sub

#Region "Ordenacion"

    ''' <summary>
    ''' Handles both combo boxes and reads both current values, so changing either one re-sorts
    ''' using both.
    ''' </summary>
    Private Sub ComboBoxOrdenarPor1_SelectionChanged(sender As Object, e As SelectionChangedEventArgs) Handles ComboBoxOrdenarPor1.SelectionChanged, ComboBoxOrdenacionAscendente1.SelectionChanged

        Dim OrdenarFotosPor As OrdenarFotosPorE = ComboBoxOrdenarPor1.ZValorEnumeracion
        Dim SortOrder As SortOrderE = ComboBoxOrdenacionAscendente1.ZValorEnumeracion

        ZExecuteOrdenacion(OrdenarFotosPor, SortOrder)

        ' Confirmamos que el evento lo estamos gestionando
        e.Handled = True

    End Sub

    Public Sub ZExecuteOrdenacion(OrdenarFotosPor As OrdenarFotosPorE, SortOrder As SortOrderE)

        ' The field is replaced by whatever OrdenarFactory returns, which is why the ListBox is
        ' rebound below. The selection is cleared after every sort.
        coleccionObservable = ColeccionObservableFabricaOrdenaciones.OrdenarFactory(coleccionObservable, OrdenarFotosPor, SortOrder)

        ' Actualizamos el control que devuelve estas
        MyListBoxFotos.DataContext = coleccionObservable
        MyListBoxFotos.ItemsSource = Nothing
        MyListBoxFotos.ItemsSource = coleccionObservable
        UnselectAll()
        SetInfoSeleccionados()

    End Sub

#End Region

    ''' <summary>
    ''' The slider value is bound to MaxWidth and MaxHeight of every thumbnail, within the XAML
    ''' range of 25 to 400.
    ''' </summary>
    Property ZTamañoMiniatura() As Double
        Get
            Return sliderTamañoDiapositiva.Value
        End Get
        Set(value As Double)
            sliderTamañoDiapositiva.Value = value
        End Set
    End Property

End Class
