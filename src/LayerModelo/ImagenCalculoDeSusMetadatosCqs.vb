Imports System.IO
Imports Dll_Wpf_UC_Libreria_2020.LayerModelo
Imports Dll_Wpf_UC_Libreria_2020.Util.Fechas
Imports Dll_Wpf_UC_Libreria_2020.Util.Interfaces
Imports H_RenameImagenes2021.LayerAccesoDatos
Imports System.Windows
Imports System.Windows.Controls

Namespace LayerModelo
''' <summary>
''' Clase que contiene la opción de menú de calculo de los datos EXIF.
''' Se usa con la fábrica factiria desde la factoría directora: FactoriaDirectoresLstFics2ItemUnaImagen
''' Esto genera un modelo que ejecuta el trabajo. La logica del trabajo está en el modelo
'''
''' Esta clase se utiliza como director de orquesta
'''     - Calculo de los datos EXIF
''' </summary>

Public Class ImagenCalculoDeSusMetadatosCqs
    Implements ICommandSencilla, IDisposable

    ''' <summary>
    ''' Nothing until ExecuteTrabajo has run, so IsValid can only be read after running the command.
    ''' </summary>
    Public ReadOnly Property ResultadoValidacion As ValidationResult

    ''' <summary>
    ''' No detiene el proceso si hy un error en la validación, continúa el proceso.
    ''' Solo detiene si la imagen recibida es nula.
    ''' </summary>
    Public ReadOnly Property IsValid As Boolean
        Get
            Return ResultadoValidacion.IsValid
        End Get
    End Property

    ''' <summary>
    ''' Unmodified Clone of the last assigned image; the file is read from its name and CanExecute
    ''' checks it.
    ''' </summary>
    Private ReadOnly Property ImagenORIGINAL As ItemUnaImagen

    Private campoUnaImagen As ItemUnaImagen
    Public Property UnaImagen As ItemUnaImagen
        Get
            Return campoUnaImagen
        End Get
        Set(value As ItemUnaImagen)
            ' Assigning Nothing is ignored, so the previous image and its copies stay in place.
            If value Is Nothing Then Exit Property
            ' Two separate Clones: EXIF results are written to campoUnaImagen and read back
            ' through UnaImagen, while ImagenORIGINAL keeps the values as received.
            campoUnaImagen = CType(value.Clone(), ItemUnaImagen)
            _ImagenORIGINAL = CType(value.Clone(), ItemUnaImagen)
        End Set
    End Property

    '
    '================================================================
    '  Constructor
    '================================================================
    '
#Region " Constructor "
    'Constructor 1
    Protected Sub New()
        MyBase.New()
    End Sub
    Public Shared Function CreateNew() As ImagenCalculoDeSusMetadatosCqs
        Return New ImagenCalculoDeSusMetadatosCqs()
    End Function

    'Constructor 2
    Public Shared Function Create(ByVal paramImagen As ItemUnaImagen) As ImagenCalculoDeSusMetadatosCqs
        Return New ImagenCalculoDeSusMetadatosCqs(paramImagen)
    End Function

    Public Sub New(ByVal paramImagen As ItemUnaImagen)
        MyBase.New
        Me.UnaImagen = paramImagen
    End Sub
#End Region

    ''' <summary>
    ''' Crea una variable con formato pasado a String para plasmar el mensaje de error o información  en la validación.
    ''' </summary>
    ''' <param name="paramIsValid"></param>
    ''' <param name="paramNombreImagen"></param>
    ''' <param name="paramNombreDelError"></param>
    ''' <param name="paramDescripcionDelProblema"></param>
    ''' <returns></returns>

    Private Function ComponerMensajeParaErrorContent(ByVal paramIsValid As Boolean,
                                                     ByVal paramNombreImagen As String,
                                                     ByVal paramNombreDelError As String,
                                                     ByVal paramDescripcionDelProblema As String) As String

        ' Example with "foto.jpg": "Exif       True  | foto.jpg | Exif generado  ". A blank part
        ' is left out together with its separator.
        Dim resultadoMensaje As String

        Using escritorMensaje As New StringWriter()
            ' "Exif" is padded to 10 columns and "True"/"False" to 5, so the first column lines up
            ' across messages.
            escritorMensaje.Write("{0,-10} {1,-5} |", "Exif", Convert.ToString(paramIsValid))
            '---------------------------------------------
            If Not String.IsNullOrWhiteSpace(paramNombreDelError) Then
                escritorMensaje.Write(" {0} |", paramNombreDelError)
            End If

            '---------------------------------------------
            If Not String.IsNullOrWhiteSpace(paramNombreImagen) Then
                escritorMensaje.Write(" {0} |", paramNombreImagen)
            End If

            '---------------------------------------------
            If Not String.IsNullOrWhiteSpace(paramDescripcionDelProblema) Then
                escritorMensaje.Write(" {0} ", paramDescripcionDelProblema)
            End If

            '---------------------------------------------
            'Para quitar problemas con las columnas del ToString siguiente, escribo espacios
            escritorMensaje.Write(" ")

            '- Lo paso a String
            escritorMensaje.Flush()
            resultadoMensaje = escritorMensaje.ToString()
        End Using   'escritorMensaje

        Return resultadoMensaje
    End Function

    '
    '================================================================
    '      ICommandSencilla - Implementacion
    '================================================================
    '
#Region "ICommandSencilla - COMMAND - Implementación "

    Public Event CanExecuteChanged As EventHandler Implements ICommandSencilla.CanExecuteChanged

    ''' <summary>
    ''' Starts at True, so the first call raises CanExecuteChanged only when there is no usable
    ''' image.
    ''' </summary>
    Private campoCanExecuteAnterior As Boolean = True '--> Hay que ponerlo a TRUE.  En Evento CanExecuteChanged

    ''' <summary>
    ''' Puede ejecutarse - Control por código para desactivar el botón
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CanExecute() As Boolean Implements ICommandSencilla.CanExecute
        Dim paramCanExecuteActual As Boolean = True

        '---------------------------------------------
        'Reglas para determinar si se ejecuta el COMMAND
        If (ImagenORIGINAL Is Nothing) OrElse ImagenORIGINAL.IsEmpty() Then
            paramCanExecuteActual = False
        End If

        '------------------------------------------------------------------
        '-- Chequeo si ha habido cambios e informo a quien me llama.
        'Cuando informo, llama al "Get" de esta funcion:  CanExecute
        If Not Object.Equals(campoCanExecuteAnterior, paramCanExecuteActual) Then
            campoCanExecuteAnterior = paramCanExecuteActual

            RaiseEvent CanExecuteChanged(Me, New EventArgs()) '#      INFORMO QUE SE HA CAMBIADO EL VALOR
        End If

        Return paramCanExecuteActual
    End Function
#End Region

    '
    '================================================================
    '  Fase de ejecución
    '================================================================
    '
#Region "Fase de ejecución"

    Public Sub ExecuteTrabajo() Implements ICommandSencilla.ExecuteTrabajo
        ExecuteTrabajoCalculoExif()
    End Sub

    ''' <summary>
    ''' EXIF
    ''' </summary>
    Private Sub ExecuteTrabajoCalculoExif()
        ' Unlike the loading director, this step throws when it cannot run.
        If (CanExecute() = False) Then
            Throw New ArgumentException("Falta el nombre de fichero de la imagen a tratar")
        End If

        Dim isValid As Boolean = True
        Dim mensajeErrorComponer As String
        ' The success message is set first; the Catch replaces it when the reading fails.
        mensajeErrorComponer = ComponerMensajeParaErrorContent(isValid, campoUnaImagen.NombreFicheroMODIFICADO.Name, Nothing, "Exif generado")

        _ResultadoValidacion = New ValidationResult(isValid, mensajeErrorComponer)

        'Inicializo el resultado del calculo EXIF para que no resulte un dato nulo.
        campoUnaImagen.ExifDistanciaFocal = "---"
        campoUnaImagen.ExifEquipoFabricante = "---"
        campoUnaImagen.ExifEquipoModelo = "---"
        ' The date does not stay Nothing: it is set from CalcularFechaTomaImagen on success, or to
        ' String.Empty in the Catch.
        campoUnaImagen.ExifFechaTomaImagen = Nothing
        campoUnaImagen.ExifTiempoExposicion = "---"
        campoUnaImagen.ExifValorAperturaDiafragmaFNumber = "---"
        campoUnaImagen.ExifVelocidadISO = "---"
        campoUnaImagen.ExifHeight = "---"
        campoUnaImagen.ExifWidth = "---"

        '
        '------------------------------------------------\
        '   Calculo el exif
        '-----------------------------------------------
        Try
            ' The file is read through the ORIGINAL name, while the messages show the MODIFICADO
            ' name.
            Dim metadatosExif1 As New MetadatosExif(Me.ImagenORIGINAL.NombreFicheroORIGINAL.FullName)
            Dim metadatosExifTag As ExifTag = Nothing

            campoUnaImagen.ExifFechaTomaImagen = CalcularFechaTomaImagen(metadatosExif1, UnaImagen.NombreFicheroORIGINALFechaCreacion)

            '-------------------------------------
            metadatosExifTag = metadatosExif1.FocalLength
            ' Only a tag with a value replaces "---". If any read throws, the rest are skipped and
            ' the Catch blanks every field, including those already filled.
            If Not metadatosExifTag.IsEmpty() Then
                campoUnaImagen.ExifDistanciaFocal = metadatosExifTag.Value
            End If

            '-------------------------------------
            metadatosExifTag = metadatosExif1.EquipoFabricante
            If Not metadatosExifTag.IsEmpty() Then
                campoUnaImagen.ExifEquipoFabricante = metadatosExifTag.Value
            End If

            '-------------------------------------
            metadatosExifTag = metadatosExif1.EquipoModelo
            If Not metadatosExifTag.IsEmpty() Then
                campoUnaImagen.ExifEquipoModelo = metadatosExifTag.Value
            End If

            '-------------------------------------
            metadatosExifTag = metadatosExif1.ExposureTime
            If Not metadatosExifTag.IsEmpty() Then
                campoUnaImagen.ExifTiempoExposicion = metadatosExifTag.Value
            End If

            '-------------------------------------
            metadatosExifTag = metadatosExif1.FNumber
            If Not metadatosExifTag.IsEmpty() Then
                campoUnaImagen.ExifValorAperturaDiafragmaFNumber = metadatosExifTag.Value
            End If

            '-------------------------------------
            metadatosExifTag = metadatosExif1.IsoSpeed
            If Not metadatosExifTag.IsEmpty() Then
                campoUnaImagen.ExifVelocidadISO = metadatosExifTag.Value
            End If

            '-------------------------------------
            metadatosExifTag = metadatosExif1.Height
            If Not metadatosExifTag.IsEmpty() Then
                campoUnaImagen.ExifHeight = metadatosExifTag.Value
            End If

            '-------------------------------------
            metadatosExifTag = metadatosExif1.Width
            If Not metadatosExifTag.IsEmpty() Then
                campoUnaImagen.ExifWidth = metadatosExifTag.Value
            End If

        Catch ex As Exception
            'En caso de error, informo del error y dejo los datos EXIF vacíos
            campoUnaImagen.ExifDistanciaFocal = String.Empty
            campoUnaImagen.ExifEquipoFabricante = String.Empty
            campoUnaImagen.ExifEquipoModelo = String.Empty
            campoUnaImagen.ExifFechaTomaImagen = String.Empty
            campoUnaImagen.ExifTiempoExposicion = String.Empty
            campoUnaImagen.ExifValorAperturaDiafragmaFNumber = String.Empty
            campoUnaImagen.ExifVelocidadISO = String.Empty
            campoUnaImagen.ExifHeight = String.Empty
            campoUnaImagen.ExifWidth = String.Empty
            '-------------------------------------
            isValid = False
            ' NameOf(Exception) yields the literal text "Exception".
            mensajeErrorComponer = ComponerMensajeParaErrorContent(isValid, campoUnaImagen.NombreFicheroMODIFICADO.Name, NameOf(Exception), ex.Message)
            _ResultadoValidacion = New ValidationResult(isValid, mensajeErrorComponer)
        End Try
    End Sub

    ''' <summary>
    ''' Calculo la fecha de creación de la imagen, por EXIF o por la fecha de creación del fichero.
    '''     1 - Intenta calcularse a través del EXIF: Campo: CreateDate
    '''     2 - Intenta calcularse a través del EXIF: Campo: DateTimeImageCreation
    '''     3 - Intenta calcularse a través del EXIF: Campo: DateTimeOriginal
    '''     4 - Usa la fecha de creación del fichero
    '''     5 - En caso de no existir ninguna, toma la del momento actual del PC.
    ''' </summary>
    ''' <param name="paramMetadatosExif"></param>
    ''' <param name="paramFechaCreacionDelFicheroImagen"></param>
    ''' <returns></returns>
    Private Shared Function CalcularFechaTomaImagen(ByRef paramMetadatosExif As MetadatosExif, ByRef paramFechaCreacionDelFicheroImagen As String) As String

        ' The first source that parses wins: CreateDate, then DateTimeImageCreation, then
        ' DateTimeOriginal, then the file creation date. A tag that is present but unparsable
        ' falls through to the next source. Date.TryParse uses the current culture.
        Dim unaFechaTomaImagen As Date
        Dim haylaFecha As Boolean = False

        '------------------
        If (haylaFecha = False) Then
            Dim unEXIFTAG = paramMetadatosExif.CreateDate
            If Not unEXIFTAG.IsEmpty() Then
                haylaFecha = Date.TryParse(unEXIFTAG.Value, unaFechaTomaImagen)
            End If
        End If

        '------------------
        If (haylaFecha = False) Then
            Dim unEXIFTAG = paramMetadatosExif.DateTimeImageCreation
            If Not unEXIFTAG.IsEmpty() Then
                haylaFecha = Date.TryParse(unEXIFTAG.Value, unaFechaTomaImagen)
            End If
        End If

        '------------------
        If (haylaFecha = False) Then
            Dim unEXIFTAG = paramMetadatosExif.DateTimeOriginal
            If Not unEXIFTAG.IsEmpty() Then
                haylaFecha = Date.TryParse(unEXIFTAG.Value, unaFechaTomaImagen)
            End If
        End If

        '------------------
        If (haylaFecha = False) Then
            haylaFecha = Date.TryParse(paramFechaCreacionDelFicheroImagen, unaFechaTomaImagen)
        End If

        '------------------
        If (haylaFecha = False) Then
            ' Last resort: the current UTC time, so a date is always produced.
            unaFechaTomaImagen = Date.UtcNow
        End If

        '
        '---- Componer Fecha en formato ISO8601
        Dim isOCalculo As New Iso8601FechasMasHorasCompleta
        Return isOCalculo.FechaCompletaLocalFormatoExtendido(unaFechaTomaImagen)
    End Function

#End Region

#Region "FIN - Implementación IDisposable"
    ''' <summary>
    ''' Determina si el objeto esta liberado
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property IsDisposed() As Boolean
        Get
            Return campoDisposedValue
        End Get
    End Property

    '#Implementación Virtual de IDispose
    Private campoDisposedValue As Boolean = False 'Para detectar las llamadas redundantes

    '#Implementación Virtual de IDispose
    ''' <summary>
    ''' Realiza la liberación de Recursos
    ''' </summary>
    ''' <param name="paramQuienMeLLama">True:Para realiza la liberación manual  -  False:Automático por el Finalize de la clase padre </param>
    ''' <remarks>Debe ser sobrescrita por las clases derivadas</remarks>
    Protected Overridable Sub Dispose(ByVal paramQuienMeLLama As Boolean)
        ' The flag is set first, so repeated Dispose calls do nothing.
        If Not campoDisposedValue Then
            Me.campoDisposedValue = True
            If paramQuienMeLLama Then
                'liberar objetos administrados
                If Me.ImagenORIGINAL IsNot Nothing Then
                    _ImagenORIGINAL = Nothing
                End If

                If Me.UnaImagen IsNot Nothing Then
                    campoUnaImagen = Nothing
                End If
            End If

        End If
    End Sub
    'Copiado desde el API: No cambiar el código de esta función
    'Dispose(ByVal disposing As Boolean) debe liberar todos los recursos usados por esta instancia.
    '#Implementación Virtual de IDispose
    Public Sub Dispose() Implements IDisposable.Dispose
        'No cambie este código. Ponga el código de liberación en Dispose(boolean).
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region  'FIN - Implementación IDisposable

End Class

End Namespace
