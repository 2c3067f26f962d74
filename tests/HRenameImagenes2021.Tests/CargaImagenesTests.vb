Imports System.Collections.ObjectModel
Imports System.Threading
Imports System.Windows.Controls.Primitives
Imports Dll_Wpf_UC_Libreria_2020.Util.Ficheros.Busquedas
Imports Dll_Wpf_UC_Libreria_2020.Util.Numeros

''' <summary>Loading a folder: search, thumbnails, dates, and the loader's cancel and error paths.</summary>
Public Class CargaImagenesTests

    <Fact>
    Public Sub BuscarCarpeta_MuestraUnaMiniaturaPorImagenConSuFechaYNoRetieneLosFicheros()
        Dim carpeta = CarpetaConFotos("a.jpg", "b.jpg", "c.jpg", "x.CR2", "nota.txt")
        Dim vista As Uc_02MainAplicacion = Nothing
        Sta.Run(Sub()
                    vista = New Uc_02MainAplicacion()
                    vista.ControlBusquedaFicheros.ZDirectorio = carpeta.FullName
                    vista.ControlBusquedaFicheros.Buscar()
                End Sub)
        Esperar(Function() vista.coleccionObservable.Count = 4 AndAlso vista.textBoxNumeroImagenesTotales.Text = "4")
        Sta.Run(Sub()
                    Assert.Equal({"a.jpg", "b.jpg", "c.jpg", "x.CR2"}, vista.coleccionObservable.Select(Function(i) i.Name).OrderBy(Function(n) n))
                    For Each item In vista.coleccionObservable
                        Assert.True(item.ImagenMiniatura.PixelWidth > 0)
                        Dim creado = New FileInfo(item.NombreFicheroORIGINAL.FullName).CreationTimeUtc
                        Assert.Equal(creado.ToString("yyyy-MM-ddTHH:mm:ss"), item.ExifFechaTomaImagen)
                    Next
                    ' The tile shows the computed thumbnail, not the file itself.
                    Dim ventana As New Window With {.Content = vista}
                    ventana.Show()
                    ventana.UpdateLayout()
                    Dim imagen = Descendientes(Of Image)(vista.MyListBoxFotos.ItemContainerGenerator.ContainerFromIndex(0)).First()
                    Assert.Same(vista.coleccionObservable(0).ImagenMiniatura, imagen.Source)
                    ventana.Close()
                    ' Reading the thumbnails and EXIF left no loaded file open: each can be renamed at once.
                    For Each item In vista.coleccionObservable
                        File.Move(item.NombreFicheroORIGINAL.FullName, item.NombreFicheroORIGINAL.FullName & ".nuevo")
                    Next
                End Sub)
    End Sub

    <Fact>
    Public Sub BuscarOtraCarpetaDuranteLaCarga_CancelaLaPrimeraYMuestraLaSegunda()
        ' Larger photos, so each load lasts; the second folder's load outlasts the rest of the first's.
        Dim primera = CarpetaConFotos(800, Enumerable.Range(1, 20).Select(Function(i) $"p{i}.jpg").ToArray())
        Dim segunda = CarpetaConFotos(800, Enumerable.Range(1, 60).Select(Function(i) $"s{i}.jpg").ToArray())
        ' The waits below hold a pool thread: the second search must not queue behind it.
        ThreadPool.SetMinThreads(8, 8)
        Dim registro = Path.Combine(AppContext.BaseDirectory, "H_RenameImagenes2021.log")
        Dim errores = If(File.Exists(registro), File.ReadAllText(registro), "")
        Dim vista As Uc_02MainAplicacion = Nothing
        Sta.Run(Sub()
                    vista = New Uc_02MainAplicacion()
                    Dim busqueda = vista.ControlBusquedaFicheros
                    Dim otra = False
                    ' The second search starts as the first folder's first thumbnail is reported.
                    busqueda.AddHandler(TextBoxBase.TextChangedEvent, New TextChangedEventHandler(
                        Sub()
                            If otra OrElse Not busqueda.ZAccesoTextBoxInformacionText.Contains("Miniatura generada") Then Return
                            otra = True
                            busqueda.ZDirectorio = segunda.FullName
                            busqueda.Buscar()
                        End Sub))
                    busqueda.ZDirectorio = primera.FullName
                    busqueda.Buscar()
                End Sub)
        Esperar(Function() vista.coleccionObservable.Count = 60 AndAlso vista.textBoxNumeroImagenesTotales.Text = "60")
        Sta.Procesar()
        Sta.Run(Sub() Assert.All(vista.coleccionObservable, Sub(i) Assert.StartsWith("s", i.Name)))
        Assert.Equal(errores, If(File.Exists(registro), File.ReadAllText(registro), ""))
    End Sub

    <Fact>
    Public Sub Director_DosVecesSobreUnFicheroQueNoSeLee()
        Sta.Procesar()
        Dim carpeta = CarpetaNueva()
        File.WriteAllText(Path.Combine(carpeta.FullName, "roto.jpg"), "no es una imagen")
        ' Run twice on a worker thread, as the loader runs.
        Dim director = Task.Run(Function()
                                    Dim d As New ItemUnaImagenCargaDatosDirector(carpeta.GetFiles().ToList())
                                    d.ExecuteTrabajo()
                                    d.ExecuteTrabajo()
                                    Return d
                                End Function).Result
        ' The file can't be read: its thumbnail is the error image, which the window's thread can show.
        Dim item = director.ListaImagenesFinalOfItemUnaImagen(0)
        Sta.Run(Sub() Assert.Same(item.ImagenMiniatura, New Image With {.Source = item.ImagenMiniatura}.Source))
        Assert.Single(director.ListaImagenesFinalOfItemUnaImagen)
    End Sub

    <Fact>
    Public Sub Cargador_CancelacionErrorYListaVacia()
        ' The program's Application is running, as it always is when the loader runs: its error path writes to the program's log.
        Sta.Procesar()
        Dim ficheros = New ObservableCollection(Of FileInfo)(CarpetaConFotos("a.jpg").GetFiles())

        Dim cancelado As New CancellationTokenSource()
        cancelado.Cancel()
        Dim cargador As New ItemUnaImagenCargaDatosDirectorTask(ficheros, Nothing, cancelado.Token)
        cargador.ExecuteTrabajo()
        Assert.Equal(TaskStatus.Canceled, cargador.TaskStatus)
        Assert.Equal(TipoProblemaValidacionE.Cancelacion, cargador.MyResultadoValidacionPersonalizada.TipoProblema)
        Assert.Empty(cargador.ListaItemUnaImagenFinal)

        cargador = New ItemUnaImagenCargaDatosDirectorTask(ficheros, New ProgresoQueFalla(), New CancellationToken())
        cargador.ExecuteTrabajo()
        Assert.False(cargador.MyResultadoValidacionPersonalizada.IsValid)
        Assert.Equal(TipoProblemaValidacionE.ProblemaExcepcion, cargador.MyResultadoValidacionPersonalizada.TipoProblema)
        Assert.Contains("progreso roto", cargador.MyResultadoValidacionPersonalizada.DescripcionProblema)
        Assert.Contains("progreso roto", File.ReadAllText(Path.Combine(AppContext.BaseDirectory, "H_RenameImagenes2021.log")))
        Assert.False(cargador.IsBusy)

        ' An error before the run's log and result exist: the report on empty input fails.
        cargador = New ItemUnaImagenCargaDatosDirectorTask(New ObservableCollection(Of FileInfo)(), New ProgresoQueFalla(1), New CancellationToken())
        cargador.ExecuteTrabajo()
        Assert.Equal(TipoProblemaValidacionE.ProblemaExcepcion, cargador.MyResultadoValidacionPersonalizada.TipoProblema)

        ' No list at all, with a progress object, is reported as wrong input.
        cargador = New ItemUnaImagenCargaDatosDirectorTask(CType(Nothing, List(Of FileInfo)), New ProgresoQueFalla(), New CancellationToken())
        cargador.ExecuteTrabajo()
        Assert.Equal(TaskStatus.Faulted, cargador.TaskStatus)
        Assert.Empty(cargador.ListaItemUnaImagenFinal)

        ' A file that can't be read, last in the list, keeps its name and shows the error image.
        Dim carpeta = CarpetaConFotos("a.jpg", "nota.txt")
        File.WriteAllText(Path.Combine(carpeta.FullName, "roto.jpg"), "no es una imagen")
        Dim lista = carpeta.GetFiles().OrderBy(Function(f) f.Name).ToList()
        cargador = New ItemUnaImagenCargaDatosDirectorTask(lista)
        cargador.ExecuteTrabajo()
        Assert.Equal({"a.jpg", "roto.jpg"}, cargador.ListaItemUnaImagenFinal.Select(Function(i) i.Name))
        Dim roto = cargador.ListaItemUnaImagenFinal(1).ImagenMiniatura
        Sta.Run(Sub() Assert.Same(roto, New Image With {.Source = roto}.Source))

        ' Run again on files that hold no image, the run publishes an empty list.
        lista.RemoveAll(Function(f) f.Extension = ".jpg")
        cargador.ExecuteTrabajo()
        Assert.Equal(TaskStatus.RanToCompletion, cargador.TaskStatus)
        Assert.Empty(cargador.ListaItemUnaImagenFinal)

        ' An item without names, as CreateNew makes it, is copied like any other.
        Assert.Equal("", CType(ItemUnaImagen.CreateNew().Clone(), ItemUnaImagen).ToString())
        Assert.Equal("", New ItemUnaImagen(ItemUnaImagen.CreateNew()).ToString())
    End Sub

    Private Class ProgresoQueFalla
        Implements IProgress(Of PorcentajeRealizadoEventArgs)

        Private informes As Integer
        Private ReadOnly falla As Integer

        ''' <summary>By default the first report on an image fails; the error path's own report then goes through.</summary>
        Public Sub New(Optional falla As Integer = 3)
            Me.falla = falla
        End Sub

        Public Sub Report(value As PorcentajeRealizadoEventArgs) Implements IProgress(Of PorcentajeRealizadoEventArgs).Report
            informes += 1
            If informes = falla Then Throw New IOException("progreso roto")
        End Sub
    End Class

    <Fact>
    Public Sub ValoresExif_DesdeLosValoresQueDaWic()
        ' WIC hands a rational as 64 bits: numerator in the low half, denominator in the high half.
        Dim racional As New ValorExifRational((2L << 32) Or &HFFFFFFFFL)
        Assert.Equal("-1/2", racional.ToString())
        Assert.Equal(-0.5, racional.ToDouble())
        Dim sinSigno As New ValorExifURational((300UL << 32) Or 1UL)
        Assert.Equal("1/300", sinSigno.ToString())
        Assert.Equal(0.0, sinSigno.ToDouble())
        Assert.Equal(4294967295UI, New ValorExifURational((1UL << 32) Or &HFFFFFFFFUL).Numerador)
        Assert.Equal("2016/05/05 17:04:26", New ValorExifStringFecha("2016:05:05 17:04:26").ToString())
        Assert.Equal(String.Empty, New ValorExifStringFecha("2016:05:05").ToString())
        Assert.Throws(Of FormatException)(Function() New ValorExifStringFecha("2016:13:45 17:04:26").ToString())
    End Sub

End Class
