' Replacement of the author's library (Wpf_UC_Libreria_2020), written from the calls in src/: file search results and options.
Namespace Util.Ficheros.Busquedas

    Public Enum TipoProblemaValidacionE
        ValorNoInicializado
        NumeroDeVeces
        SonUnaImagen
        ExtensionNoValida
        FicheroValidoOriginal
        CopiaConExito
        ErrorCopiaConProblemas
        Cancelacion
        ProblemaExcepcion
    End Enum

    ''' <summary>Outcome of a job: valid or not, the kind of problem and its text.</summary>
    Public Class ResultadoValidacionPersonalizada
        Public Property IsValid As Boolean = True
        Public Property TipoProblema As TipoProblemaValidacionE = TipoProblemaValidacionE.ValorNoInicializado
        Public Property DescripcionProblema As String = String.Empty

        Public Shared Function CreateNew() As ResultadoValidacionPersonalizada
            Return New ResultadoValidacionPersonalizada()
        End Function
    End Class

    ''' <summary>Which folders and files a search accepts.</summary>
    Public Class OpcionesDeBusqueda
        Public Property PermitirBusquedasRecursivasEnSubdirectorios As Boolean
        Public Property PermitirDirectoriosOcultos As Boolean
        Public Property PermitirDirectoriosVacios As Boolean
        Public Property PermitirDirectoriosQueNoExistenEnDisco As Boolean
        Public Property PermitirDirectoriosRaizDeUnidades As Boolean = True
        Public Property PermitirDirectoriosReadOnly As Boolean = True
        Public Property PermitirFicherosOcultos As Boolean
        Public Property PermitirFicherosQueNoExistenEnDisco As Boolean
        Public Property PermitirFicherosReadOnly As Boolean = True
        Public Property PermitirFicherosVacios As Boolean
    End Class

End Namespace
