Imports System.Threading
Imports System.Windows.Threading

''' <summary>
''' Runs test code on one STA thread with a running dispatcher and the program's own Application,
''' as the program runs its windows.
''' </summary>
Friend Module Sta

    Private ReadOnly despachador As Dispatcher = Arrancar()

    Private Function Arrancar() As Dispatcher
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

    ''' <summary>Lets the dispatcher process what is queued (layout, bindings, events).</summary>
    Friend Sub Procesar()
        despachador.Invoke(Sub() Return, DispatcherPriority.ApplicationIdle)
    End Sub

End Module
