Imports System.Windows.Input
Imports System.Windows.Media
Imports System.Windows.Threading
Imports Dll_Wpf_UC_Libreria_2020.Util.Ini

''' <summary>The rename job: compose the new names, preview and validate them, back up, rename on disk.</summary>
Public Class CambioNombreTests

    Private Const FechaToma As String = "2021-07-13T11:45:02"

    ''' <summary>A new folder holding the given files, each containing its own name.</summary>
    Private Shared Function Carpeta(ParamArray nombres() As String) As String
        Dim ruta = CarpetaNueva().FullName
        For Each nombre In nombres
            File.WriteAllText(Path.Combine(ruta, nombre), nombre)
        Next
        Return ruta
    End Function

    ''' <summary>The folder's .jpg files by name, the first <paramref name="seleccionadas"/> selected.</summary>
    Private Shared Function Imagenes(ruta As String, seleccionadas As Integer) As ColeccionObservableOfItemUnaImagen
        Dim coleccion As New ColeccionObservableOfItemUnaImagen
        For Each fichero In New DirectoryInfo(ruta).GetFiles("*.jpg").OrderBy(Function(f) f.Name)
            coleccion.Add(New ItemUnaImagen(fichero) With {.IsSelected = coleccion.Count < seleccionadas, .ExifFechaTomaImagen = FechaToma})
        Next
        Return coleccion
    End Function

    ''' <summary>The text each row of the list shows on screen.</summary>
    Private Shared Function TextosVisibles(lista As ItemsControl) As List(Of String)
        lista.UpdateLayout()
        Return Enumerable.Range(0, lista.Items.Count).
            Select(Function(i) Descendientes(Of TextBlock)(lista.ItemContainerGenerator.ContainerFromIndex(i)).First().Text).ToList()
    End Function

    Private Shared Function PuedeAplicar(control As Uc_HerramientaCambioNombre) As Boolean
        Return ApplicationCommands.[New].CanExecute(Nothing, control.ButtonAceptar)
    End Function

    ''' <summary>Takes the row at <paramref name="indice"/> out of the rename with the Delete key.</summary>
    Private Shared Sub Suprimir(lista As ListView, indice As Integer)
        lista.SelectedIndex = indice
        lista.RaiseEvent(New KeyEventArgs(Keyboard.PrimaryDevice, PresentationSource.FromVisual(lista), 0, Key.Delete) With {.RoutedEvent = Keyboard.KeyDownEvent})
    End Sub

    Private Shared Function Mensaje(control As Uc_HerramientaCambioNombre) As String
        Return CStr(control.LabelDescripcionDeErrores.Content)
    End Function

    ''' <summary>Own text, sequence number and date taken, joined by underscores, as a user picks them.</summary>
    Private Shared Sub ElegirViajeSecuenciaFecha(control As Uc_HerramientaCambioNombre)
        control.ControlAjustesDeFormato.ZcheckBoxFormatoInsertarSubrayado = True
        control.ControlComboBoxComponerNombreIzquierdo.ZTextoSelectedItem = "Viaje"
        control.ControlComboBoxComponerNombreCentro.SelectedIndex = 1
        control.ControlComboBoxComponerNombreDerecho.SelectedIndex = 2
    End Sub

    <Fact>
    Public Sub DesdeLaVentanaPrincipal_CopiaRenombraRegistraYRecuerdaLasOpciones()
        File.Delete(New IniFile("H_RenameImagenes2021").RutaFichero)
        Dim ruta = Carpeta("a.jpg", "b.jpg", "c.jpg", "d.jpg")
        Dim copia = Carpeta()
        Dim vistaPrevia As New List(Of String)
        Dim enPantalla As New List(Of String)
        Sta.Run(Sub()
                    Dim ventana As New MainWindowTres()
                    ventana.Show()
                    Dim principal = ventana.Uc_02MainAplicacion
                    principal.coleccionObservable = Imagenes(ruta, 4)
                    principal.MyListBoxFotos.ItemsSource = principal.coleccionObservable
                    Dim fallo As Exception = Nothing
                    ' The dialog is modal: this runs inside its message loop, once it is idle.
                    ventana.Dispatcher.BeginInvoke(DispatcherPriority.ApplicationIdle, New Action(
                        Sub()
                            Try
                                Dim dialogo = Application.Current.Windows.OfType(Of WindowHerramientaCambioNombreDialog)().Single()
                                Dim control = dialogo.ControlHerramientaCambioNombre
                                ElegirViajeSecuenciaFecha(control)
                                ' d.jpg is taken out after a new name was composed for it.
                                Suprimir(control.ListViewListaFicherosOriginales, 3)
                                control.ControlAjustesDeFormato.ZcheckBoxConservarNumeroSecuencia = True
                                control.ControlCopiaSeguridad.ZCheckBoxHacerCopiasDeSeguridad = True
                                control.ControlCopiaSeguridad.ZDirectorioDondeSeHaceLaCopia = copia
                                vistaPrevia.AddRange(TextosVisibles(control.ListViewListaFicherosConNombreConvertido))
                                Assert.True(PuedeAplicar(control), Mensaje(control))
                                ' Archivo > Aceptar (Ctrl+S) does what Aplicar Cambios does.
                                ApplicationCommands.Save.Execute(Nothing, dialogo)
                            Catch ex As Exception
                                fallo = ex
                            Finally
                                For Each abierto In Application.Current.Windows.OfType(Of WindowHerramientaCambioNombreDialog)().ToList()
                                    If abierto.IsVisible Then abierto.Close()
                                Next
                            End Try
                        End Sub))
                    principal.ExecuteButtonCambioDeNombre()
                    If fallo IsNot Nothing Then Throw New Xunit.Sdk.XunitException("En el diálogo: " & fallo.ToString())
                    principal.MyListBoxFotos.UpdateLayout()
                    enPantalla.AddRange(Descendientes(Of CheckBox)(principal.MyListBoxFotos).Select(Function(c) Descendientes(Of TextBlock)(c).Single().Text))
                    ventana.Close()
                End Sub)

        Dim fecha = Date.Parse(FechaToma).ToString("yyyy_MM_dd")
        Dim nuevos = {$"Viaje_001_{fecha}.jpg", $"Viaje_002_{fecha}.jpg", $"Viaje_003_{fecha}.jpg"}
        Assert.Equal(nuevos, vistaPrevia)
        ' On disk: the three selected files carry their new names and contents, the fourth keeps its name.
        Assert.Equal(nuevos.Append("d.jpg").Order(), Directory.GetFiles(ruta, "*.jpg").Select(AddressOf Path.GetFileName).Order())
        Assert.Equal({"a.jpg", "b.jpg", "c.jpg"}, nuevos.Select(Function(n) File.ReadAllText(Path.Combine(ruta, n))))
        Dim informe = File.ReadAllText(Path.Combine(ruta, "InformeProcesoRename.logLandavel"))
        Assert.All(nuevos, Sub(n) Assert.Contains(Path.Combine(ruta, n), informe))
        ' The backup holds the originals under their old names, and its own log.
        Assert.Equal({"a.jpg", "b.jpg", "c.jpg"}, Directory.GetFiles(copia, "*.jpg").Select(AddressOf Path.GetFileName).Order())
        Assert.All({"a.jpg", "b.jpg", "c.jpg"}, Sub(n) Assert.Equal(n, File.ReadAllText(Path.Combine(copia, n))))
        Assert.True(File.Exists(Path.Combine(copia, "InformeProcesoCopiaSeguridad.logLandavel")))
        ' The main window shows the new names, underscores included, and d.jpg under its own.
        Assert.Equal(nuevos.Append("d.jpg").Order(), enPantalla.Order())

        ' Reopened, the dialog has the choices it was closed with; the sequence goes on from 004.
        Sta.Run(Sub()
                    Dim dialogo As New WindowHerramientaCambioNombreDialog()
                    Dim control = dialogo.ControlHerramientaCambioNombre
                    Assert.Equal("Viaje", control.ControlComboBoxComponerNombreIzquierdo.Text)
                    Assert.Equal(1, control.ControlComboBoxComponerNombreCentro.SelectedIndex)
                    Assert.Equal(2, control.ControlComboBoxComponerNombreDerecho.SelectedIndex)
                    Assert.True(control.ControlCopiaSeguridad.ZCheckBoxHacerCopiasDeSeguridad)
                    Assert.Equal(copia, control.ControlCopiaSeguridad.ZDirectorioDondeSeHaceLaCopia)
                    Assert.Equal("004", control.ControlAjustesDeFormato.ZNumeroDeSecuencia)
                    dialogo.Close()
                End Sub)
    End Sub

    ''' <summary>Builds the dialog on the folder's images, lets <paramref name="preparar"/> set it up, and returns whether Aplicar Cambios is enabled and the message.</summary>
    Private Shared Function Validar(coleccion As ColeccionObservableOfItemUnaImagen, preparar As Action(Of Uc_HerramientaCambioNombre)) As (Puede As Boolean, Mensaje As String)
        File.Delete(New IniFile("H_RenameImagenes2021").RutaFichero)
        Dim resultado As (Puede As Boolean, Mensaje As String) = Nothing
        Sta.Run(Sub()
                    ' Not shown: validation needs no screen, and a NUL typed in a shown combo breaks text layout under Wine.
                    Dim dialogo As New WindowHerramientaCambioNombreDialog With {.ZColeccionObservableOfItemUnaImagen = coleccion}
                    Dim control = dialogo.ControlHerramientaCambioNombre
                    preparar(control)
                    resultado = (PuedeAplicar(control), Mensaje(control))
                    dialogo.Close()
                End Sub)
        Return resultado
    End Function

    ''' <summary>Validation of the folder's images, set up by <paramref name="preparar"/>, refuses with the message that starts with <paramref name="prefijo"/>.</summary>
    Private Shared Sub Rechaza(prefijo As String, coleccion As ColeccionObservableOfItemUnaImagen, preparar As Action(Of Uc_HerramientaCambioNombre))
        Dim r = Validar(coleccion, preparar)
        Assert.False(r.Puede, prefijo)
        Assert.StartsWith(prefijo, r.Mensaje)
    End Sub

    <Fact>
    Public Sub Validacion_SinProblemas_PermiteAplicar()
        Dim r = Validar(Imagenes(Carpeta("a.jpg", "b.jpg"), 2), AddressOf ElegirViajeSecuenciaFecha)
        Assert.True(r.Puede)
        Assert.Equal("", r.Mensaje)
    End Sub

    <Fact>
    Public Sub Validacion_CadaProblemaMuestraSuMensajeYNoDejaAplicar()
        ' Duplicated new name; new name equal to another image's; empty name.
        Rechaza("A) ", Imagenes(Carpeta("a.jpg", "b.jpg"), 2), Sub(c) c.ControlComboBoxComponerNombreIzquierdo.ZTextoSelectedItem = "Viaje")
        Rechaza("B) ", Imagenes(Carpeta("a.jpg", "b.jpg"), 1), Sub(c) c.ControlComboBoxComponerNombreIzquierdo.ZTextoSelectedItem = "b")
        Rechaza("C) ", Imagenes(Carpeta("a.jpg", "b.jpg"), 2), Sub(c) c.ControlComboBoxComponerNombreIzquierdo.ZTextoSelectedItem = "Via" & ChrW(0) & "je")

        ' New name already on disk.
        Dim ruta = Carpeta("a.jpg", "b.jpg")
        Dim coleccion = Imagenes(ruta, 2)
        File.WriteAllText(Path.Combine(ruta, $"Viaje_002_{Date.Parse(FechaToma):yyyy_MM_dd}.jpg"), "")
        Rechaza("D) PROBLEMA: Ficheros nuevos", coleccion, AddressOf ElegirViajeSecuenciaFecha)
        ' The same with one image alone.
        ruta = Carpeta("a.jpg")
        coleccion = Imagenes(ruta, 1)
        File.WriteAllText(Path.Combine(ruta, $"Viaje_001_{Date.Parse(FechaToma):yyyy_MM_dd}.jpg"), "")
        Rechaza("D) PROBLEMA: Ficheros nuevos", coleccion, AddressOf ElegirViajeSecuenciaFecha)

        ' Backup asked with its folder cleared, or into the images' own folder.
        Rechaza("E) ", Imagenes(Carpeta("a.jpg", "b.jpg"), 2),
                Sub(c)
                    ElegirViajeSecuenciaFecha(c)
                    c.ControlCopiaSeguridad.ZCheckBoxHacerCopiasDeSeguridad = True
                    c.ControlCopiaSeguridad.ZDirectorioDondeSeHaceLaCopia = Nothing
                End Sub)
        Dim origen = Carpeta("a.jpg", "b.jpg")
        Rechaza("D) PROBLEMA: LA RUTA", Imagenes(origen, 2),
                Sub(c)
                    ElegirViajeSecuenciaFecha(c)
                    c.ControlCopiaSeguridad.ZCheckBoxHacerCopiasDeSeguridad = True
                    c.ControlCopiaSeguridad.ZDirectorioDondeSeHaceLaCopia = origen
                End Sub)
    End Sub

    <Fact>
    Public Sub ListaOriginal_DobleClicTomaElTextoYSuprSacaLaImagen()
        File.Delete(New IniFile("H_RenameImagenes2021").RutaFichero)
        Dim coleccion = Imagenes(Carpeta("IMG_20210714_playa.jpg", "IMG_20210715_rio.jpg"), 2)
        Sta.Run(Sub()
                    Dim dialogo As New WindowHerramientaCambioNombreDialog With {.ZColeccionObservableOfItemUnaImagen = coleccion}
                    Dim control = dialogo.ControlHerramientaCambioNombre
                    control.ControlComboBoxComponerNombreIzquierdo.ZTextoSelectedItem = "Viaje"
                    control.ControlComboBoxComponerNombreCentro.SelectedIndex = 1
                    dialogo.Show()
                    Try
                        Dim lista = control.ListViewListaFicherosOriginales
                        lista.SelectedIndex = 0
                        lista.RaiseEvent(New MouseButtonEventArgs(Mouse.PrimaryDevice, 0, MouseButton.Left) With {.RoutedEvent = Control.MouseDoubleClickEvent})
                        Assert.Equal("playa", control.ControlComboBoxComponerNombreDerecho.ZTextoSelectedItem)
                        ' Recomposing the names rebuilt the lists and dropped the selection.
                        Suprimir(lista, 0)
                        Assert.Equal({"IMG_20210715_rio.jpg"}, lista.Items.Cast(Of ItemUnaImagen).Select(Function(i) i.Name))
                        Assert.Single(control.ListViewListaFicherosConNombreConvertido.Items)
                    Finally
                        dialogo.Close()
                    End Try
                End Sub)
    End Sub

End Class
