Imports System.Collections.ObjectModel
Imports System.Threading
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

        cargador = New ItemUnaImagenCargaDatosDirectorTask(New ObservableCollection(Of FileInfo)())
        cargador.ExecuteTrabajo()
        Assert.Equal(TaskStatus.Faulted, cargador.TaskStatus)
        Assert.Empty(cargador.ListaItemUnaImagenFinal)
    End Sub

    Private Class ProgresoQueFalla
        Implements IProgress(Of PorcentajeRealizadoEventArgs)

        Private informes As Integer

        ''' <summary>The first report on an image fails; the error path's own report then goes through.</summary>
        Public Sub Report(value As PorcentajeRealizadoEventArgs) Implements IProgress(Of PorcentajeRealizadoEventArgs).Report
            informes += 1
            If informes = 3 Then Throw New IOException("progreso roto")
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
