' Replacement of the author's library (Wpf_UC_Libreria_2020), written from the calls in src/: folder search control.
Imports System.Collections.ObjectModel
Imports System.IO
Imports Dll_Wpf_UC_Libreria_2020.Util.Ficheros.Busquedas
Imports Dll_Wpf_UC_Libreria_2020.Util.Ini

''' <summary>
''' Folder text with browse, search and clear buttons, a progress bar and an information text.
''' The search runs in the background over the folder with the ZOpcionesDeBusqueda filters, fills
''' ZColeccionObservableFicherosEncontradosFI and raises ZTaskCompletado.
''' </summary>
Public Class UC_BuscaFicherosTask
    Inherits UserControl

    Public Shared ReadOnly ZTaskCompletadoEvent As RoutedEvent = EventManager.RegisterRoutedEvent("ZTaskCompletado", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(UC_BuscaFicherosTask))
    Public Shared ReadOnly ZTextDirectorioChangedEvent As RoutedEvent = EventManager.RegisterRoutedEvent("ZTextDirectorioChanged", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(UC_BuscaFicherosTask))
    Public Shared ReadOnly ZBotonBorrarPulsadoEvent As RoutedEvent = EventManager.RegisterRoutedEvent("ZBotonBorrarPulsado", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(UC_BuscaFicherosTask))

    Private ReadOnly TextBoxDirectorio As New TextBox With {.Margin = New Thickness(2), .VerticalContentAlignment = VerticalAlignment.Center}
    Private ReadOnly ProgressBarBusqueda As New ProgressBar With {.Height = 10, .Margin = New Thickness(2)}
    Private ReadOnly TextBoxInformacion As New TextBox With {.IsReadOnly = True, .TextWrapping = TextWrapping.Wrap, .Height = 40, .Margin = New Thickness(2), .VerticalScrollBarVisibility = ScrollBarVisibility.Auto}

    Public ReadOnly Property ZOpcionesDeBusqueda As New OpcionesDeBusqueda
    Public ReadOnly Property ZColeccionObservableFicherosEncontradosFI As New ObservableCollection(Of FileInfo)
    ''' <summary>Where the folder dialog starts; empty starts at the computer's drives.</summary>
    Public Property ZDirectorioInicialString As String = String.Empty

    Public Sub New()
        Dim fila As New DockPanel
        Dim botones As New StackPanel With {.Orientation = Orientation.Horizontal}
        DockPanel.SetDock(botones, Dock.Right)
        botones.Children.Add(Boton("...", "Elegir carpeta", Sub() ZOpenBusquedaFicherosDialog()))
        botones.Children.Add(Boton("Buscar", "Buscar las imágenes de la carpeta", Sub() Buscar()))
        botones.Children.Add(Boton("Borrar", "Vaciar la carpeta y la lista", Sub() Borrar()))
        fila.Children.Add(botones)
        fila.Children.Add(TextBoxDirectorio)
        Dim panel As New StackPanel
        panel.Children.Add(fila)
        panel.Children.Add(ProgressBarBusqueda)
        panel.Children.Add(TextBoxInformacion)
        Content = panel
        AddHandler TextBoxDirectorio.TextChanged, Sub() RaiseEvent ZTextDirectorioChanged(Me, New RoutedEventArgs(ZTextDirectorioChangedEvent, Me))
        AddHandler TextBoxDirectorio.KeyDown, Sub(s, e) If e.Key = Key.Enter Then Buscar()
    End Sub

    Private Shared Function Boton(texto As String, ayuda As String, accion As Action) As Button
        Dim b As New Button With {.Content = texto, .ToolTip = ayuda, .Margin = New Thickness(2), .Padding = New Thickness(6, 0, 6, 0)}
        AddHandler b.Click, Sub() accion()
        Return b
    End Function

    Public ReadOnly Property ZAccesoProgressBar As ProgressBar
        Get
            Return ProgressBarBusqueda
        End Get
    End Property

    Public Property ZAccesoTextBoxInformacionText As String
        Get
            Return TextBoxInformacion.Text
        End Get
        Set(value As String)
            TextBoxInformacion.Text = value
        End Set
    End Property

    ''' <summary>Folder being searched.</summary>
    Public Property ZDirectorio As String
        Get
            Return TextBoxDirectorio.Text
        End Get
        Set(value As String)
            TextBoxDirectorio.Text = value
        End Set
    End Property

    Public Custom Event ZTaskCompletado As RoutedEventHandler
        AddHandler(value As RoutedEventHandler)
            [AddHandler](ZTaskCompletadoEvent, value)
        End AddHandler
        RemoveHandler(value As RoutedEventHandler)
            [RemoveHandler](ZTaskCompletadoEvent, value)
        End RemoveHandler
        RaiseEvent(sender As Object, e As RoutedEventArgs)
            [RaiseEvent](e)
        End RaiseEvent
    End Event

    Public Custom Event ZTextDirectorioChanged As RoutedEventHandler
        AddHandler(value As RoutedEventHandler)
            [AddHandler](ZTextDirectorioChangedEvent, value)
        End AddHandler
        RemoveHandler(value As RoutedEventHandler)
            [RemoveHandler](ZTextDirectorioChangedEvent, value)
        End RemoveHandler
        RaiseEvent(sender As Object, e As RoutedEventArgs)
            [RaiseEvent](e)
        End RaiseEvent
    End Event

    Public Custom Event ZBotonBorrarPulsado As RoutedEventHandler
        AddHandler(value As RoutedEventHandler)
            [AddHandler](ZBotonBorrarPulsadoEvent, value)
        End AddHandler
        RemoveHandler(value As RoutedEventHandler)
            [RemoveHandler](ZBotonBorrarPulsadoEvent, value)
        End RemoveHandler
        RaiseEvent(sender As Object, e As RoutedEventArgs)
            [RaiseEvent](e)
        End RaiseEvent
    End Event

    ''' <summary>Lets the user pick a folder, then searches it.</summary>
    Public Sub ZOpenBusquedaFicherosDialog()
        Dim dialogo As New Microsoft.Win32.OpenFolderDialog With {.Title = "Carpeta de imágenes", .InitialDirectory = If(ZDirectorio <> String.Empty, ZDirectorio, ZDirectorioInicialString)}
        If dialogo.ShowDialog() = True Then
            ZDirectorio = dialogo.FolderName
            Buscar()
        End If
    End Sub

    Public Sub ZExpandirContraerTextoInformacion()
        TextBoxInformacion.Visibility = If(TextBoxInformacion.Visibility = Visibility.Visible, Visibility.Collapsed, Visibility.Visible)
    End Sub

    Private Sub Borrar()
        ZColeccionObservableFicherosEncontradosFI.Clear()
        ZDirectorio = String.Empty
        ZAccesoTextBoxInformacionText = String.Empty
        ProgressBarBusqueda.Value = 0
        RaiseEvent ZBotonBorrarPulsado(Me, New RoutedEventArgs(ZBotonBorrarPulsadoEvent, Me))
    End Sub

    ''' <summary>Searches the folder in the background, then raises ZTaskCompletado with the files found.</summary>
    Public Async Sub Buscar()
        Dim directorio = ZDirectorio.Trim()
        ZColeccionObservableFicherosEncontradosFI.Clear()
        If Not Directory.Exists(directorio) Then
            ZAccesoTextBoxInformacionText = $"No existe la carpeta [{directorio}]"
            Return
        End If
        ZAccesoTextBoxInformacionText = $"Buscando en [{directorio}]..."
        ProgressBarBusqueda.IsIndeterminate = True
        Dim encontrados = Await System.Threading.Tasks.Task.Run(Function() BuscarFicheros(New DirectoryInfo(directorio), ZOpcionesDeBusqueda))
        ProgressBarBusqueda.IsIndeterminate = False
        For Each fichero In encontrados
            ZColeccionObservableFicherosEncontradosFI.Add(fichero)
        Next
        ZAccesoTextBoxInformacionText = $"Ficheros encontrados: {encontrados.Count}"
        RaiseEvent ZTaskCompletado(Me, New RoutedEventArgs(ZTaskCompletadoEvent, Me))
    End Sub

    ''' <summary>The files of a folder (and of its subfolders when asked) that the options accept.</summary>
    Private Shared Function BuscarFicheros(carpeta As DirectoryInfo, opciones As OpcionesDeBusqueda) As List(Of FileInfo)
        Dim lista As New List(Of FileInfo)
        Dim esRaiz = carpeta.Parent Is Nothing
        If (esRaiz AndAlso Not opciones.PermitirDirectoriosRaizDeUnidades) OrElse
           (Not carpeta.Exists AndAlso Not opciones.PermitirDirectoriosQueNoExistenEnDisco) Then Return lista
        If Not carpeta.Exists Then Return lista
        If Not esRaiz AndAlso ((carpeta.Attributes.HasFlag(FileAttributes.Hidden) AndAlso Not opciones.PermitirDirectoriosOcultos) OrElse
           (carpeta.Attributes.HasFlag(FileAttributes.ReadOnly) AndAlso Not opciones.PermitirDirectoriosReadOnly)) Then Return lista
        Try
            For Each fichero In carpeta.EnumerateFiles()
                If fichero.Attributes.HasFlag(FileAttributes.Hidden) AndAlso Not opciones.PermitirFicherosOcultos Then Continue For
                If fichero.IsReadOnly AndAlso Not opciones.PermitirFicherosReadOnly Then Continue For
                If fichero.Length = 0 AndAlso Not opciones.PermitirFicherosVacios Then Continue For
                lista.Add(fichero)
            Next
            If opciones.PermitirBusquedasRecursivasEnSubdirectorios Then
                For Each subcarpeta In carpeta.EnumerateDirectories()
                    Dim deLaSubcarpeta = BuscarFicheros(subcarpeta, opciones)
                    If deLaSubcarpeta.Count > 0 OrElse opciones.PermitirDirectoriosVacios Then lista.AddRange(deLaSubcarpeta)
                Next
            End If
        Catch ex As UnauthorizedAccessException
        End Try
        Return lista
    End Function

    Private Function Seccion() As String
        Return NameOf(UC_BuscaFicherosTask)
    End Function

    Private Shared Function NombreIni() As String
        Return Reflection.Assembly.GetEntryAssembly().GetName().Name
    End Function

    ''' <summary>Restores the last folder and whether the information text is shown.</summary>
    Public Sub LeerDatosDeIni()
        Using ini As New IniFile(NombreIni())
            ZDirectorio = ini.GetString(Seccion(), "Directorio", String.Empty)
            TextBoxInformacion.Visibility = If(ini.GetBoolean(Seccion(), "InformacionVisible", True), Visibility.Visible, Visibility.Collapsed)
        End Using
    End Sub

    Public Sub GuardarDatosEnIni()
        Using ini As New IniFile(NombreIni())
            ini.WriteValue(Seccion(), "Directorio", ZDirectorio)
            ini.WriteValue(Seccion(), "InformacionVisible", TextBoxInformacion.Visibility = Visibility.Visible)
            ini.Flush()
        End Using
    End Sub

End Class
