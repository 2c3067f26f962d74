Imports Dll_Wpf_UC_Libreria_2020

''' <summary>
''' Actions of the Ayuda menu: pages of the program's documentation site, the system's own
''' information tools, and the About text. A program or page that cannot be opened is reported
''' to the user, and the window stays usable.
''' </summary>
Public Class WpfMenuAyuda
    Implements IDisposable

    Private Const SITIO_DOCUMENTACION As String = "http://documentacion.example/informatica/herramientas2022/H_FotosRenameImagenes2021-2024/"

    Private ReadOnly ventana As Window

    Public Sub New(ventana As Window)
        Me.ventana = ventana
    End Sub

    ''' <summary>Through the library's shell launcher, which reports a program or page it cannot open.</summary>
    Private Shared Sub Lanzar(programa As String)
        Using lanzador As New Dll_Wpf_UC_Libreria_2020.Util.Lanzar.LanzarLinkProcessStartCqs(programa)
            lanzador.Execute()
        End Using
    End Sub

    Public Sub AccionMenuAyudaWikypedia()
        Lanzar(SITIO_DOCUMENTACION & "Wikipedia.html")
    End Sub

    Public Sub AccionMenuAyudaLicencia()
        Lanzar(SITIO_DOCUMENTACION & "Licencia.html")
    End Sub

    Public Sub AccionMenuAyudaSoporteTecnico()
        Lanzar(SITIO_DOCUMENTACION & "SoporteTecnico.html")
    End Sub

    Public Sub AccionMenuAyudaInformarError()
        Lanzar(SITIO_DOCUMENTACION & "InformarError.html")
    End Sub

    Public Sub WpfLanzarAyudaHerramientaInformacionDelSistema()
        Lanzar("msinfo32.exe")
    End Sub

    Public Sub WpfLanzarAyudaHerramientaDiagnosticoDirectX()
        Lanzar("dxdiag.exe")
    End Sub

    Public Sub WpfLanzarAyudaHerramientaMonitorDeRecursos()
        Lanzar("resmon.exe")
    End Sub

    Public Sub WpfLanzarAyudaHerramientaMonitorDeRendimiento()
        Lanzar("perfmon.exe")
    End Sub

    Public Sub WpfLanzarAyudaHerramientaPanelDeControl()
        Lanzar("control.exe")
    End Sub

    Public Sub WpfLanzarAyudaHerramientaSimboloDelSistema()
        Lanzar("cmd.exe")
    End Sub

    Public Sub WpfLanzarAyudaHerramientaVersionWindows()
        Lanzar("winver.exe")
    End Sub

    ''' <summary>The program's description and version, shown in a message window.</summary>
    Public Sub AccionMenuAyudaAcercaDe()
        Using version As New Util.Menus.GetVersionInfo(ventana.Title)
            Dim texto = version.GetNombreVersionFechaCompilacion & Environment.NewLine & Util.Menus.TextoDescripcionAplicacion.GetDescripcion()
            Dim acercaDe As New WindowMuestraMensaje With {.ZCabecera = "Acerca de", .ZMensaje = texto, .Owner = ventana}
            acercaDe.ShowDialog()
        End Using
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
    End Sub

End Class

''' <summary>Plays the system sound that comes before the help.</summary>
Public Class ReproducirSonidoHelp
    Implements IDisposable

    Public Sub ExecuteTrabajo()
        System.Media.SystemSounds.Beep.Play()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
    End Sub

End Class
