Imports System.Threading
Imports System.Windows.Threading

' Every WPF test runs on the one STA thread, and several share the program's INI file.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>
<Assembly: AssemblyFixture(GetType(CierreDelPrograma))>

''' <summary>After the last test the program's Application shuts down, as when the program is closed:
''' a process that ends with its WPF thread still running crashes under Wine.</summary>
Public NotInheritable Class CierreDelPrograma
    Implements IDisposable

    Public Sub Dispose() Implements IDisposable.Dispose
        Sta.Terminar()
    End Sub

End Class

''' <summary>
''' Runs test code on one STA thread with a running dispatcher and the program's own Application,
''' as the program runs its windows.
''' </summary>
Friend Module Sta

    Private ReadOnly despachador As Dispatcher = Arrancar()

    Private Function Arrancar() As Dispatcher
        ' Each run starts, as a first start does, with no settings file.
        File.Delete(New Dll_Wpf_UC_Libreria_2020.Util.Ini.IniFile("H_RenameImagenes2021").RutaFichero)
        Dim listo As New ManualResetEventSlim()
        Dim resultado As Dispatcher = Nothing
        Dim hilo As New Thread(Sub()
                                   resultado = Dispatcher.CurrentDispatcher
                                   Dim programa As New H_RenameImagenes2021.Application()
                                   programa.InitializeComponent()
                                   programa.ShutdownMode = ShutdownMode.OnExplicitShutdown
                                   listo.Set()
                                   Dispatcher.Run()
                               End Sub) With {.IsBackground = True}
        hilo.SetApartmentState(ApartmentState.STA)
        hilo.Start()
        listo.Wait()
        Return resultado
    End Function

    ''' <summary>Runs the action on the STA thread; its exceptions reach the caller.</summary>
    Friend Sub Run(accion As Action)
        despachador.Invoke(accion)
    End Sub

    ''' <summary>Shuts the program's Application down (its windows close), then its dispatcher, which this thread started, and waits for the thread to end.</summary>
    Friend Sub Terminar()
        Run(Sub() System.Windows.Application.Current.Shutdown())
        Procesar()
        despachador.InvokeShutdown()
        despachador.Thread.Join()
    End Sub

    ''' <summary>Lets the dispatcher process what is queued (layout, bindings, events).</summary>
    Friend Sub Procesar()
        despachador.Invoke(Sub() Return, DispatcherPriority.ApplicationIdle)
    End Sub

End Module

''' <summary>Folders of photos that the tests write, and what the windows show of them.</summary>
Friend Module Ficheros

    ''' <summary>A new empty folder of its own under the temporary folder.</summary>
    Friend Function CarpetaNueva() As DirectoryInfo
        Return Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "HRename_" & Guid.NewGuid().ToString("N")))
    End Function

    ''' <summary>A new folder holding the named files: text in a .txt file, and a small JPEG of grey noise made with WPF's encoder under any other name.</summary>
    Friend Function CarpetaConFotos(ParamArray nombres() As String) As DirectoryInfo
        Return CarpetaConFotos(64, nombres)
    End Function

    ''' <summary>The same, with JPEGs <paramref name="ancho"/> pixels wide.</summary>
    Friend Function CarpetaConFotos(ancho As Integer, ParamArray nombres() As String) As DirectoryInfo
        Dim carpeta = CarpetaNueva()
        For Each nombre In nombres
            Dim ruta = Path.Combine(carpeta.FullName, nombre)
            If Not nombre.EndsWith(".txt") Then
                Dim pixeles = New Byte(ancho * (ancho * 3 \ 4) - 1) {}
                Call New Random(ancho).NextBytes(pixeles)
                Dim codificador As New JpegBitmapEncoder()
                codificador.Frames.Add(BitmapFrame.Create(BitmapSource.Create(ancho, ancho * 3 \ 4, 96, 96, PixelFormats.Gray8, Nothing, pixeles, ancho)))
                Using fichero = File.Create(ruta)
                    codificador.Save(fichero)
                End Using
            Else
                File.WriteAllText(ruta, "no es una imagen")
            End If
        Next
        Return carpeta
    End Function

    ''' <summary>The elements of type T below the root in the visual tree, depth first.</summary>
    Friend Iterator Function Descendientes(Of T As DependencyObject)(raiz As DependencyObject) As IEnumerable(Of T)
        For i = 0 To VisualTreeHelper.GetChildrenCount(raiz) - 1
            Dim hijo = VisualTreeHelper.GetChild(raiz, i)
            If TypeOf hijo Is T Then Yield DirectCast(hijo, T)
            For Each nieto In Descendientes(Of T)(hijo)
                Yield nieto
            Next
        Next
    End Function

    ''' <summary>Waits, letting the STA thread work, until the condition (checked on that thread) holds.</summary>
    Friend Sub Esperar(condicion As Func(Of Boolean))
        Dim limite = Date.Now.AddSeconds(60)
        Dim cumplida = False
        Do
            Sta.Run(Sub() cumplida = condicion())
            If cumplida Then Return
            Threading.Thread.Sleep(100)
        Loop While Date.Now < limite
        Throw New TimeoutException("La condición no se ha cumplido")
    End Sub

End Module
