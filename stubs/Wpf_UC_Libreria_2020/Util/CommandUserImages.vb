' Replacement of the author's library (Wpf_UC_Libreria_2020), written from the calls in src/: the menu commands.
Namespace Util.Controles

    ''' <summary>A RoutedUICommand that shows its caption where it is used as a menu header.</summary>
    Public Class RoutedUICommandTexto
        Inherits RoutedUICommand

        Public Sub New(texto As String, nombre As String)
            MyBase.New(texto, nombre, GetType(CommandUserImages))
        End Sub

        Public Overrides Function ToString() As String
            Return Text
        End Function
    End Class

    ''' <summary>The commands of the main window's menus, with their Spanish captions.</summary>
    Public NotInheritable Class CommandUserImages
        Public Shared ReadOnly OrdenarPorFechaToma As New RoutedUICommandTexto("Ordenar por fecha de toma", NameOf(OrdenarPorFechaToma))
        Public Shared ReadOnly InvertirSeleccion As New RoutedUICommandTexto("Invertir selección", NameOf(InvertirSeleccion))
        Public Shared ReadOnly QuitarSeleccion As New RoutedUICommandTexto("Quitar selección", NameOf(QuitarSeleccion))
        Public Shared ReadOnly SeleccionarSoloImagenesJPG As New RoutedUICommandTexto("Seleccionar solo imágenes JPG", NameOf(SeleccionarSoloImagenesJPG))
        Public Shared ReadOnly SeleccionarSoloImagenesRaw As New RoutedUICommandTexto("Seleccionar solo imágenes RAW", NameOf(SeleccionarSoloImagenesRaw))
        Public Shared ReadOnly ReNameNumImagenes As New RoutedUICommandTexto("Cambio de nombres", NameOf(ReNameNumImagenes))
        Public Shared ReadOnly Miniaturas_tamaño_01_064 As New RoutedUICommandTexto("Miniaturas 64", NameOf(Miniaturas_tamaño_01_064))
        Public Shared ReadOnly Miniaturas_tamaño_02_096 As New RoutedUICommandTexto("Miniaturas 96", NameOf(Miniaturas_tamaño_02_096))
        Public Shared ReadOnly Miniaturas_tamaño_03_128 As New RoutedUICommandTexto("Miniaturas 128", NameOf(Miniaturas_tamaño_03_128))
        Public Shared ReadOnly Miniaturas_tamaño_04_192 As New RoutedUICommandTexto("Miniaturas 192", NameOf(Miniaturas_tamaño_04_192))
        Public Shared ReadOnly Miniaturas_tamaño_05_256 As New RoutedUICommandTexto("Miniaturas 256", NameOf(Miniaturas_tamaño_05_256))
        Public Shared ReadOnly Miniaturas_tamaño_06_384 As New RoutedUICommandTexto("Miniaturas 384", NameOf(Miniaturas_tamaño_06_384))
        Public Shared ReadOnly SimpreVisible As New RoutedUICommandTexto("Siempre visible", NameOf(SimpreVisible))
        Public Shared ReadOnly Calculadora As New RoutedUICommandTexto("Calculadora", NameOf(Calculadora))
        Public Shared ReadOnly NotePad As New RoutedUICommandTexto("Bloc de notas", NameOf(NotePad))
        Public Shared ReadOnly Browser As New RoutedUICommandTexto("Navegador", NameOf(Browser))
        Public Shared ReadOnly Options As New RoutedUICommandTexto("Opciones", NameOf(Options))
        Public Shared ReadOnly AyudaContenidos As New RoutedUICommandTexto("Contenidos", NameOf(AyudaContenidos))
        Public Shared ReadOnly AyudaWikipediaPaginaInicio As New RoutedUICommandTexto("Página de inicio", NameOf(AyudaWikipediaPaginaInicio))
        Public Shared ReadOnly AyudaLicencia As New RoutedUICommandTexto("Licencia", NameOf(AyudaLicencia))
        Public Shared ReadOnly AyudaSoporteTecnico As New RoutedUICommandTexto("Soporte técnico", NameOf(AyudaSoporteTecnico))
        Public Shared ReadOnly AyudaInformacionSistemaWinInstalado As New RoutedUICommandTexto("Información del sistema", NameOf(AyudaInformacionSistemaWinInstalado))
        Public Shared ReadOnly AyudaInformacionSistemamDxDiag As New RoutedUICommandTexto("Diagnóstico de DirectX", NameOf(AyudaInformacionSistemamDxDiag))
        Public Shared ReadOnly AyudaMonitorDeRecursos As New RoutedUICommandTexto("Monitor de recursos", NameOf(AyudaMonitorDeRecursos))
        Public Shared ReadOnly AyudaMonitorDeRendimiento As New RoutedUICommandTexto("Monitor de rendimiento", NameOf(AyudaMonitorDeRendimiento))
        Public Shared ReadOnly AyudaPanelDeControl As New RoutedUICommandTexto("Panel de control", NameOf(AyudaPanelDeControl))
        Public Shared ReadOnly AyudaSimboloDelSistema As New RoutedUICommandTexto("Símbolo del sistema", NameOf(AyudaSimboloDelSistema))
        Public Shared ReadOnly AyudaVersionWindows As New RoutedUICommandTexto("Versión de Windows", NameOf(AyudaVersionWindows))
        Public Shared ReadOnly AyudaInformarError As New RoutedUICommandTexto("Informar de un error", NameOf(AyudaInformarError))
        Public Shared ReadOnly AyudaProporcionarSugerencia As New RoutedUICommandTexto("Proporcionar una sugerencia", NameOf(AyudaProporcionarSugerencia))
        Public Shared ReadOnly AyudaAcercaDe As New RoutedUICommandTexto("Acerca de", NameOf(AyudaAcercaDe))
    End Class

End Namespace
