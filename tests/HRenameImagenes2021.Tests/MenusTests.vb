Imports System.Windows.Threading
Imports Dll_Wpf_UC_Libreria_2020
Imports Dll_Wpf_UC_Libreria_2020.Util.Controles

''' <summary>The Ayuda menu's own texts.</summary>
Public Class MenusTests

    <Fact>
    Public Sub AyudaAcercaDe_MuestraLaDescripcionYLaVersion()
        Sta.Run(Sub()
                    Dim ventana As New MainWindowTres()
                    ventana.Show()
                    Dim mensaje As WindowMuestraMensaje = Nothing
                    ' Queued before the command, at idle priority: Execute does not return until
                    ' the message window closes, and this callback, run while it is open, keeps
                    ' that window in mensaje and closes it.
                    ventana.Dispatcher.BeginInvoke(Sub()
                                                       mensaje = System.Windows.Application.Current.Windows.OfType(Of WindowMuestraMensaje)().Single()
                                                       mensaje.Close()
                                                   End Sub, DispatcherPriority.ApplicationIdle)
                    CommandUserImages.AyudaAcercaDe.Execute(Nothing, ventana)
                    ' The text starts with the program name and version label and includes the
                    ' application description.
                    Assert.StartsWith("H_RenameImagenes2021 - Versión: ", mensaje.ZMensaje)
                    Assert.Contains(Util.Menus.TextoDescripcionAplicacion.GetDescripcion(), mensaje.ZMensaje)
                    ventana.Close()
                End Sub)
    End Sub

End Class
