Imports System.Windows.Input
Imports Dll_Wpf_UC_Libreria_2020.Util.Controles
Imports Dll_Wpf_UC_Libreria_2020.Util.Enumeraciones
Imports Dll_Wpf_UC_Libreria_2020.Util.Ini

''' <summary>The main window's commands on loaded photos: select, sort, thumbnail size, copy, bars.</summary>
Public Class ComandosVentanaTests

    ''' <summary>
    ''' Settings file of the program's IniFile: deleting it makes the next window start with no
    ''' saved settings.
    ''' </summary>
    Private Shared ReadOnly Ini As String = New IniFile("H_RenameImagenes2021").RutaFichero

    ''' <summary>Four photos, each with its own size and date taken, in neither name, size nor date order.</summary>
    Private Shared Function CuatroFotos() As ColeccionObservableOfItemUnaImagen
        Dim carpeta = CarpetaNueva()
        Dim coleccion As New ColeccionObservableOfItemUnaImagen()
        ' Sizes and dates are chosen so each order differs: by name a b c d, by size d(100) a(200)
        ' c(300) b(400), by date taken c(2019) a(2020) d(2021) b(2022), while the list holds d b a
        ' c.
        For Each dato In {("d.jpg", 100, "2021-01-01T00:00:00"), ("b.jpg", 400, "2022-01-01T00:00:00"),
                          ("a.jpg", 200, "2020-01-01T00:00:00"), ("c.cr2", 300, "2019-01-01T00:00:00")}
            Dim ruta = Path.Combine(carpeta.FullName, dato.Item1)
            ' Zero bytes, not an image: the file length equals the listed size, and the items are
            ' built directly with no load.
            File.WriteAllBytes(ruta, New Byte(dato.Item2 - 1) {})
            ' The date taken is set as a sortable text, so text order is date order.
            coleccion.Add(New ItemUnaImagen(New FileInfo(ruta)) With {.ExifFechaTomaImagen = dato.Item3})
        Next
        Return coleccion
    End Function

    ''' <summary>Runs the steps on the main window, shown with no saved settings and its list holding the
    ''' photos as a finished load leaves it, and closes the window after them.</summary>
    Private Shared Sub EnLaVentana(pasos As Action(Of MainWindowTres, Uc_02MainAplicacion))
        Sta.Run(Sub()
                    ' Deleted before the window is made, so no settings from an earlier test reach
                    ' it.
                    File.Delete(Ini)
                    Dim ventana As New MainWindowTres()
                    ventana.Show()
                    Dim vista = ventana.Uc_02MainAplicacion
                    For Each item In CuatroFotos()
                        vista.coleccionObservable.Add(item)
                    Next
                    vista.MyListBoxFotos.ItemsSource = vista.coleccionObservable
                    Try
                        pasos(ventana, vista)
                    Finally
                        ventana.Close()
                    End Try
                End Sub)
    End Sub

    Private Shared Function Nombres(lista As IEnumerable) As String
        Return String.Join(" ", lista.Cast(Of ItemUnaImagen)().Select(Function(i) i.Name))
    End Function

    ''' <summary>What a click on the button does: its command, routed from the button.</summary>
    Private Shared Sub Pulsar(boton As Button)
        ' Executing with the button as target routes the command from the button up to its
        ' handlers, as a click would, without simulating input.
        CType(boton.Command, RoutedCommand).Execute(Nothing, boton)
    End Sub

    ''' <summary>The given element inside the tile of the item, once laid out.</summary>
    Private Shared Function EnLaMiniatura(Of T As DependencyObject)(vista As Uc_02MainAplicacion, item As ItemUnaImagen) As T
        ' Layout first, so the tile containers exist; before that ContainerFromItem can return
        ' Nothing.
        vista.UpdateLayout()
        Return Descendientes(Of T)(vista.MyListBoxFotos.ItemContainerGenerator.ContainerFromItem(item)).FirstOrDefault()
    End Function

    <Fact>
    Public Sub Seleccionar_MenusBotonesYCasillas_CambianLaSeleccionYSusContadores()
        EnLaVentana(Sub(ventana, vista)
                    Dim fotos = vista.coleccionObservable
                    ' Reads as "total/selected", for example "4/1" with one photo selected.
                    Dim contadores = Function() vista.textBoxNumeroImagenesTotales.Text & "/" & vista.textBoxNumeroImagenesSeleccionadasListBox.Text

                    ApplicationCommands.SelectAll.Execute(Nothing, ventana)
                    Assert.Equal("4/4", contadores())
                    CommandUserImages.QuitarSeleccion.Execute(Nothing, ventana)
                    Assert.Equal("4/0", contadores())
                    vista.MyListBoxFotos.SelectedItems.Add(fotos(0))
                    Assert.Equal("4/1", contadores())
                    ' Only d.jpg is selected, so inverting selects the other three, listed in
                    ' collection order.
                    CommandUserImages.InvertirSeleccion.Execute(Nothing, ventana)
                    Assert.Equal("b.jpg a.jpg c.cr2", Nombres(fotos.ToListIsSelectedTrue()))
                    ' c.cr2 is the only raw photo, so it alone stays selected.
                    CommandUserImages.SeleccionarSoloImagenesRaw.Execute(Nothing, ventana)
                    Assert.Equal("c.cr2", Nombres(fotos.ToListIsSelectedTrue()))
                    ' The three .jpg files are selected, so the count is 3.
                    CommandUserImages.SeleccionarSoloImagenesJPG.Execute(Nothing, ventana)
                    Assert.Equal("4/3", contadores())

                    ' A tile's check box selects or clears that tile's photo, whatever the list has selected.
                    EnLaMiniatura(Of CheckBox)(vista, fotos(1)).IsChecked = False
                    Assert.Equal("d.jpg a.jpg", Nombres(fotos.ToListIsSelectedTrue()))
                    Assert.Equal("4/2", contadores())
                    ' fotos(3) is c.cr2: checking it adds it, back to three selected.
                    EnLaMiniatura(Of CheckBox)(vista, fotos(3)).IsChecked = True
                    Assert.Equal("4/3", contadores())

                    Pulsar(vista.buttonQuitarSeleccion1)
                    Assert.Equal("4/0", contadores())
                    Pulsar(vista.buttonSeleccionatTodo1)
                    Assert.Equal("4/4", contadores())
                End Sub)
    End Sub

    <Fact>
    Public Sub Ordenar_BotonMenuYCombos_CambianElOrdenDeLasMiniaturas()
        EnLaVentana(Sub(ventana, vista)
                    ' Ascending by date taken: 2019, 2020, 2021, 2022.
                    Pulsar(vista.buttonOrdenarPorFechasToma1)
                    Assert.Equal("c.cr2 a.jpg d.jpg b.jpg", Nombres(vista.MyListBoxFotos.Items))
                    ' Changing only the direction combo reverses the order at once.
                    vista.ComboBoxOrdenacionAscendente1.SelectedItem = "Descendente"
                    Assert.Equal("b.jpg d.jpg a.jpg c.cr2", Nombres(vista.MyListBoxFotos.Items))
                    ' The menu sorts by name but keeps the descending direction chosen above, and
                    ' sets the field combo to match.
                    ventana.MenuMiniaturasOrdenarNombreArchivo.RaiseEvent(New RoutedEventArgs(MenuItem.ClickEvent))
                    Assert.Equal("d.jpg c.cr2 b.jpg a.jpg", Nombres(vista.MyListBoxFotos.Items))
                    Assert.Equal("SoloElNombre", vista.ComboBoxOrdenarPor1.ZTextoSelectedItem)
                End Sub)
    End Sub

    <Theory>
    <InlineData(OrdenarFotosPorE.SoloElNombre, SortOrderE.Ascendente, "a.jpg b.jpg c.cr2 d.jpg")>
    <InlineData(OrdenarFotosPorE.SoloElNombre, SortOrderE.Descendente, "d.jpg c.cr2 b.jpg a.jpg")>
    <InlineData(OrdenarFotosPorE.ExifFechaTomaImagen, SortOrderE.Ascendente, "c.cr2 a.jpg d.jpg b.jpg")>
    <InlineData(OrdenarFotosPorE.ExifFechaTomaImagen, SortOrderE.Descendente, "b.jpg d.jpg a.jpg c.cr2")>
    <InlineData(OrdenarFotosPorE.TamañoImagen, SortOrderE.Ascendente, "d.jpg a.jpg c.cr2 b.jpg")>
    <InlineData(OrdenarFotosPorE.TamañoImagen, SortOrderE.Descendente, "b.jpg c.cr2 a.jpg d.jpg")>
    Public Sub Ordenar_PorNombreFechaDeTomaYTamaño_EnAmbosSentidos(campo As OrdenarFotosPorE, sentido As SortOrderE, esperado As String)
        Dim fotos = CuatroFotos()
        ' One photo is selected before sorting, yet the sorted collection has none selected.
        fotos(1).IsSelected = True
        Dim ordenadas = ColeccionObservableFabricaOrdenaciones.OrdenarFactory(fotos, campo, sentido)
        Assert.Equal(esperado, Nombres(ordenadas))
        Assert.Equal(0, ordenadas.CountTodosLosFicherosSeleccionados())
    End Sub

    <Fact>
    Public Sub Ordenar_ValorDeEnumeracionDesconocido_Lanza()
        Dim fotos = CuatroFotos()
        ' A value cast from 3, which the test takes as outside each enumeration, makes the factory
        ' throw whichever parameter carries it.
        Assert.Throws(Of EnumeracionElseException2020)(Function() ColeccionObservableFabricaOrdenaciones.OrdenarFactory(fotos, CType(3, OrdenarFotosPorE), SortOrderE.Ascendente))
        Assert.Throws(Of EnumeracionElseException2020)(Function() ColeccionObservableFabricaOrdenaciones.OrdenarFactory(fotos, OrdenarFotosPorE.TamañoImagen, CType(3, SortOrderE)))
    End Sub

    <Fact>
    Public Sub TamañoMiniaturas_MenuYDeslizador_CambianLaMiniatura()
        EnLaVentana(Sub(ventana, vista)
                    CommandUserImages.Miniaturas_tamaño_04_192.Execute(Nothing, ventana)
                    ' The size menu sets the tile width: 252 for this entry.
                    Assert.Equal(252.0, EnLaMiniatura(Of StackPanel)(vista, vista.coleccionObservable(0)).ActualWidth)
                    ' The slider then overrides the menu: the tile is as wide as its value.
                    vista.sliderTamañoDiapositiva.Value = 100
                    Assert.Equal(100.0, EnLaMiniatura(Of StackPanel)(vista, vista.coleccionObservable(0)).ActualWidth)
                End Sub)
    End Sub

    <Fact>
    Public Sub Copiar_DejaLasRutasDeLasSeleccionadasEnElPortapapeles()
        EnLaVentana(Sub(ventana, vista)
                    Dim fotos = vista.coleccionObservable
                    ' Selected in the order b.jpg, then c.cr2.
                    vista.MyListBoxFotos.SelectedItems.Add(fotos(1))
                    vista.MyListBoxFotos.SelectedItems.Add(fotos(3))
                    ApplicationCommands.Copy.Execute(Nothing, ventana)
                    ' The clipboard holds the full paths of the selected files, in selection
                    ' order.
                    Assert.Equal({fotos(1).NombreFicheroORIGINAL.FullName, fotos(3).NombreFicheroORIGINAL.FullName},
                                 Clipboard.GetFileDropList().Cast(Of String)())
                End Sub)
    End Sub

    <Fact>
    Public Sub BarrasOrdenYSiempreVisible_SeGuardanAlCerrarYVuelvenAlAbrir()
        ' Deleted before and after, so neither this test's saved settings nor earlier ones reach
        ' other tests.
        File.Delete(Ini)
        Sta.Run(Sub()
                    Dim ventana As New MainWindowTres()
                    ventana.Show()
                    Dim vista = ventana.Uc_02MainAplicacion
                    ' The button and the menu item each collapse one bar: together they hide the
                    ' numbers and the job buttons.
                    Pulsar(vista.ButtonExpandir)
                    ventana.BarraBotonesExpandirContraer.RaiseEvent(New RoutedEventArgs(MenuItem.ClickEvent))
                    Assert.Equal(Visibility.Collapsed, vista.GroupBoxConNumeros.Visibility)
                    Assert.Equal(Visibility.Collapsed, vista.LineaBotonesTrabajos.Visibility)
                    vista.ComboBoxOrdenarPor1.ZValorEnumeracion = OrdenarFotosPorE.TamañoImagen
                    vista.ComboBoxOrdenacionAscendente1.ZValorEnumeracion = SortOrderE.Descendente
                    vista.sliderTamañoDiapositiva.Value = 300
                    ' The menu item is checked first, then the command run; together they make the
                    ' window topmost.
                    ventana.MenuVentanaSiempreVisible.IsChecked = True
                    CommandUserImages.SimpreVisible.Execute(Nothing, ventana)
                    Assert.True(ventana.Topmost)
                    ' Closing saves the bars, sort field, direction, slider value and topmost
                    ' state that the next window reads.
                    ventana.Close()

                    ' Not shown: the asserts below hold on a window that is only constructed, so
                    ' the saved settings are applied while it is built.
                    ventana = New MainWindowTres()
                    vista = ventana.Uc_02MainAplicacion
                    Assert.Equal(Visibility.Collapsed, vista.GroupBoxConNumeros.Visibility)
                    Assert.Equal(Visibility.Collapsed, vista.LineaBotonesTrabajos.Visibility)
                    Assert.Equal(OrdenarFotosPorE.TamañoImagen, vista.ComboBoxOrdenarPor1.ZValorEnumeracion)
                    Assert.Equal(SortOrderE.Descendente, vista.ComboBoxOrdenacionAscendente1.ZValorEnumeracion)
                    Assert.Equal(300.0, vista.sliderTamañoDiapositiva.Value)
                    Assert.True(ventana.Topmost)
                    ' The same two controls expand the bars again.
                    Pulsar(vista.ButtonExpandir2)
                    ventana.BarraInformacionExpandirContraer.RaiseEvent(New RoutedEventArgs(MenuItem.ClickEvent))
                    Assert.Equal(Visibility.Visible, vista.LineaBotonesTrabajos.Visibility)
                    Assert.Equal(Visibility.Visible, vista.GroupBoxConNumeros.Visibility)
                    ventana.Close()
                End Sub)
        File.Delete(Ini)
    End Sub

End Class
