' Loads an image file as a WPF BitmapImage decoded to a chosen width, for use as a thumbnail, and
' records the outcome of each attempt as a ValidationResult. The constructor first loads a fixed
' error image from the application's resources and makes it the current thumbnail, so
' GetImagenMiniatura has something to show before any load and after a failed one. The caller sets
' NombreFichero and optionally TamañoImagen, may check CanExecute, then calls ExecuteTrabajo,
' which runs GenerarImagen. A successful load replaces the thumbnail; a failed one keeps the
' previous thumbnail and marks ResultadoValidacion invalid. Messages for both outcomes are built
' by ComponerMensajeParaErrorContent.
Imports System.Windows.Controls
Imports System.Windows.Media.Imaging

Namespace LayerModelo
Public Class ImagenCalculaMiniaturaCqs
    Implements Dll_Wpf_UC_Libreria_2020.Util.Interfaces.ICommandSencilla
    Implements IDisposable

    ''' <summary>
    ''' Decode width in pixels used until TamañoImagen is set.
    ''' </summary>
    Private Const TAMAÑO_POR_DEFECTO As Int32 = 256
    ''' <summary>
    ''' Lower bound that the TamañoImagen setter enforces.
    ''' </summary>
    Private Const TAMAÑO_MINIMO_PERMITIDO As Int32 = 84

#Region "Validacion"
    ''' <summary>
    ''' Each load attempt replaces this result with a new one and never edits it; its text comes
    ''' from ComponerMensajeParaErrorContent.
    ''' </summary>
    Public ReadOnly Property ResultadoValidacion As ValidationResult

    Public ReadOnly Property IsValid() As Boolean
        Get
            ' Reads through ResultadoValidacion, which Dispose sets to Nothing, so this is only
            ' meaningful before disposal.
            Return ResultadoValidacion.IsValid
        End Get
    End Property 'IsValid As Boolean -  READONLY
#End Region   'Validacion


    Public Property NombreFichero As Dll_Wpf_UC_Libreria_2020.Util.NomFic.NombreDeFichero2020


    Private campoTamañoImagen As Int32 = TAMAÑO_POR_DEFECTO

    Public Property TamañoImagen As Int32
        Get
            Return campoTamañoImagen
        End Get
        Set(value As Int32)

            ' Values below 84 are raised to 84, so 50 becomes 84 while 300 is kept. There is no
            ' upper bound, and the stored value becomes DecodePixelWidth in GenerarImagen.
            If value < TAMAÑO_MINIMO_PERMITIDO Then
                value = TAMAÑO_MINIMO_PERMITIDO
            End If

            campoTamañoImagen = value
        End Set
    End Property


    ''' <summary>
    ''' Starts as the error image and changes only when GenerarImagen succeeds.
    ''' </summary>
    Private campoImagenMiniatura As BitmapImage = Nothing

    Public ReadOnly Property GetImagenMiniatura As BitmapImage
        Get
            Return campoImagenMiniatura
        End Get
    End Property

    Private campoImagenMiniaturaError As BitmapImage = Nothing

    Public ReadOnly Property GetImagenMiniaturaError As BitmapImage
        Get
            Return campoImagenMiniaturaError
        End Get
    End Property

#Region "Constructor - CreateNew - Create"

    Public Sub New()

        Me._ResultadoValidacion = ValidationResult.ValidResult
        Me.NombreFichero = Dll_Wpf_UC_Libreria_2020.Util.NomFic.NombreDeFichero2020.CreateNew


        ' Loading the error image also writes ResultadoValidacion. If that load fails, both
        ' thumbnail fields stay Nothing.
        Me.campoImagenMiniaturaError = GenerarImagenParaErrores()
        Me.campoImagenMiniatura = Me.campoImagenMiniaturaError
        Me.campoTamañoImagen = TAMAÑO_POR_DEFECTO

        ' Reset after the error-image load so a new object always starts valid; a failure of that
        ' load is reported only through Debug output.
        Me._ResultadoValidacion = ValidationResult.ValidResult
    End Sub    'New

    Public Shared Function CreateNew() As ImagenCalculaMiniaturaCqs
        Return New ImagenCalculaMiniaturaCqs
    End Function   ' CreateNew() As ImagenCalculaMiniaturaCqs - SHARED

    Public Shared Function Create(paramNombreFichero As Dll_Wpf_UC_Libreria_2020.Util.NomFic.NombreDeFichero2020) As ImagenCalculaMiniaturaCqs
        Return New ImagenCalculaMiniaturaCqs(paramNombreFichero)
    End Function   ' Create() As ImagenCalculaMiniaturaCqs - SHARED

    Public Sub New(paramNombreFichero As Dll_Wpf_UC_Libreria_2020.Util.NomFic.NombreDeFichero2020)
        ' Me.New runs first, so the error image is in place before the name is stored.
        Me.New
        Me.NombreFichero = paramNombreFichero

    End Sub

    Public Sub New(paramNombreFichero As Dll_Wpf_UC_Libreria_2020.Util.NomFic.NombreDeFichero2020, paramTamañoImagen As Int32)
        Me.New
        Me.NombreFichero = paramNombreFichero
        ' Goes through the property setter, so the size is clamped; for example, 40 becomes 84.
        Me.TamañoImagen = paramTamañoImagen

    End Sub
#End Region

#Region "Generador de mensajes"
    Private Function ComponerMensajeParaErrorContent(paramIsValid As Boolean, paramNombreImagen As String, paramNombreDelError As String, paramDescripcionDelProblema As String) As String

        Using LogPaLuego = New System.IO.StringWriter
            ' "{0,-10}" pads "Thumbnail" to ten characters and "{1,-5}" pads True to five. A
            ' success for a.jpg therefore reads "Thumbnail  True  | a.jpg | Miniatura generada  ",
            ' and a failure reads "Thumbnail  False | Exception | a.jpg | " followed by the
            ' message.
            LogPaLuego.Write("{0,-10} {1,-5} |", "Thumbnail", Convert.ToString(paramIsValid))

            ' Blank parts are left out together with their separators; the error name, when
            ' present, comes before the image name.
            If Not String.IsNullOrWhiteSpace(paramNombreDelError) Then
                LogPaLuego.Write(" {0} |", paramNombreDelError)
            End If

            If Not String.IsNullOrWhiteSpace(paramNombreImagen) Then


                LogPaLuego.Write(" {0} |", paramNombreImagen)
            End If

            If Not String.IsNullOrWhiteSpace(paramDescripcionDelProblema) Then
                LogPaLuego.Write(" {0} ", paramDescripcionDelProblema)
            End If

            LogPaLuego.Write(" ")
            LogPaLuego.Flush()

            ' The text is taken before the Using block ends and disposes the writer.
            Return LogPaLuego.ToString
        End Using      ' - Using LogPaLuego = New System.IO.StringWriter

    End Function   ' ComponerMensajeParaErrorContent(paramIsValid As Boolean, paramNombreImagen As String, paramNombreDelError As String, paramDescripcionDelProblema As String) As String


#End Region

#Region "Implementacion de interface ICommandSencilla - CanExecute() - ExecuteTrabajo()"

    Public Event CanExecuteChanged As EventHandler Implements Dll_Wpf_UC_Libreria_2020.Util.Interfaces.ICommandSencilla.CanExecuteChanged
    ''' <summary>
    ''' Holds the last value CanExecute returned. It starts True, so the first call made with no
    ''' NombreFichero raises CanExecuteChanged.
    ''' </summary>
    Dim campoCanExecuteAnterior As Boolean = True

    Public Function CanExecute() As Boolean Implements Dll_Wpf_UC_Libreria_2020.Util.Interfaces.ICommandSencilla.CanExecute
        ' 1. Defines a data object to return.
        Dim ValorComprobarCanExecute As Boolean = True


        If Me.NombreFichero Is Nothing Then
            ValorComprobarCanExecute = False
        End If


        ' 2. Avisa si ha cambiado el estado
        If (Not Object.Equals(Me.campoCanExecuteAnterior, ValorComprobarCanExecute)) Then
            Me.campoCanExecuteAnterior = ValorComprobarCanExecute
            RaiseEvent CanExecuteChanged(Me, New EventArgs)
        End If

        ' 3. Return the result of your processing.
        Return ValorComprobarCanExecute

    End Function  'CanExecute() As Boolean

    Public Sub ExecuteTrabajo() Implements Dll_Wpf_UC_Libreria_2020.Util.Interfaces.ICommandSencilla.ExecuteTrabajo
        ' The returned bitmap is not used here; callers read the outcome through
        ' GetImagenMiniatura and ResultadoValidacion.
        GenerarImagen()

    End Sub   ' ExecuteTrabajo()

#End Region

    Private Function GenerarImagen() As BitmapImage

        Dim isValid As Boolean = True
        ' The success message is stored before loading, and the catch block replaces it on
        ' failure. NombreFichero is read here, outside the Try.
        Dim objValidationContent = ComponerMensajeParaErrorContent(isValid, Me.NombreFichero.Name, Nothing, "Miniatura generada")
        Me._ResultadoValidacion = New ValidationResult(isValid, objValidationContent)


        Try

            Dim objBitmapImage As New BitmapImage()
            objBitmapImage.BeginInit()
            ' Only the width is set, so WPF scales the height to keep the aspect ratio.
            objBitmapImage.DecodePixelWidth = Me.TamañoImagen
            ' OnLoad decodes the whole file during EndInit, so load errors surface inside this Try
            ' and the file is not read again later.
            objBitmapImage.CacheOption = System.Windows.Media.Imaging.BitmapCacheOption.OnLoad

            objBitmapImage.UriSource = New Uri(Me.NombreFichero.FullName, UriKind.RelativeOrAbsolute)
            objBitmapImage.EndInit()
            objBitmapImage.Freeze()  ' Existe mucha informacion de que es importante el FREEZE para el BITMAP

            Me.campoImagenMiniatura = objBitmapImage
            Return objBitmapImage

        Catch ex As Exception
            ' The thumbnail field is left as it was, which is the error image unless an earlier
            ' load succeeded, and Nothing is returned.
            isValid = False
            objValidationContent = ComponerMensajeParaErrorContent(isValid, Me.NombreFichero.Name, "Exception", ex.Message)
            Me._ResultadoValidacion = New ValidationResult(isValid, objValidationContent)

            Return Nothing
        End Try

    End Function   'Private Function GenerarImagen() As BitmapImage

    Private Function GenerarImagenParaErrores() As BitmapImage

        Dim isValid As Boolean = True
        Dim objValidationContent = ComponerMensajeParaErrorContent(isValid, "GenerarImagenParaErrores", Nothing, "Imagen para errores, generada")
        Me._ResultadoValidacion = New ValidationResult(isValid, objValidationContent)


        Try


            Dim objBitmapImage As New BitmapImage()
            objBitmapImage.BeginInit()
            ' Fixed width of 225 pixels, independent of TamañoImagen.
            objBitmapImage.DecodePixelWidth = 225
            objBitmapImage.CacheOption = System.Windows.Media.Imaging.BitmapCacheOption.OnLoad
            ' Nos vamos al proyecto donde esta el codigo Principal
            ' https://stackoverflow.com/questions/8670217/resource-file-folder-in-wpf-and-vb-net
            ' Path is from main solution (if relative, first dot means start in MyViewProject folder)


            objBitmapImage.UriSource = New Uri("pack://application:,,,/Images/ImagenParaErrores.png", UriKind.Absolute)
            ' EndInit resolves the pack URI against the application's resources; if the image is
            ' not found it throws and the catch runs.
            objBitmapImage.EndInit()
            ' Frozen like the decoded thumbnail, so it can be shown from another thread.
            objBitmapImage.Freeze()

            Return objBitmapImage

        Catch ex As Exception
            isValid = False
            objValidationContent = ComponerMensajeParaErrorContent(isValid, "GenerarImagenParaErrores", "Exception", ex.Message)
            ' The failure is also written to Debug output because the constructor overwrites
            ' ResultadoValidacion right after this call.
            System.Diagnostics.Debug.WriteLine(" ERROR  [{0}] - {1}", System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name, objValidationContent)
            Me._ResultadoValidacion = New ValidationResult(isValid, objValidationContent)

            Return Nothing
        End Try


    End Function   'Private Function GenerarImagenParaErrores() As BitmapImage

#Region "Implementacion de interface IDisposable"
#Region "Destruir el objeto - IDisposable"

    ''' <summary>
    ''' Set at the start of Dispose(Boolean) and exposed as IsDisposed.
    ''' </summary>
    Private campoDisposedValue As Boolean    ' To detect redundant calls
    Public ReadOnly Property IsDisposed As Boolean
        Get
            Return campoDisposedValue
        End Get
    End Property

    ''' <summary>
    ''' Marks itself disposed first, so repeat calls do nothing. NombreFichero, the caller's own name
    ''' object, and the bitmaps are just released.
    ''' </summary>
    Protected Overridable Sub Dispose(paramQuienMeLLama As Boolean)
        If Not Me.campoDisposedValue Then
            ' 1. marca como  hecho
            Me.campoDisposedValue = True

            ' True only when called from Dispose(); only then are the references to the images,
            ' the result and the name dropped.
            If paramQuienMeLLama Then
                ' dispose managed state (managed objects).

                If Me.campoImagenMiniatura IsNot Nothing Then
                    Me.campoImagenMiniatura = Nothing
                End If

                If Me.campoImagenMiniaturaError IsNot Nothing Then
                    Me.campoImagenMiniaturaError = Nothing
                End If

                If Me.ResultadoValidacion IsNot Nothing Then
                    Me._ResultadoValidacion = Nothing
                End If


                If Me.NombreFichero IsNot Nothing Then
                    Me.NombreFichero = Nothing
                End If

            End If

            ' 4. Liberar los recursos propios  -----------------------------

            Me.campoTamañoImagen = 0

        End If


    End Sub   'Protected Overridable Sub Dispose(paramQuienMeLLama as boolean)


    Public Sub Dispose() Implements IDisposable.Dispose
        ' No cambiar este codigo. Coloca el codigo de limpieza (cleanup) en la funcion Dispose(paramQuienMeLLama as boolean)
        Dispose(True)

        ' Tells the garbage collector not to finalize this object after explicit disposal.
        GC.SuppressFinalize(Me)
    End Sub
#End Region
#End Region
End Class  ' ImagenCalculaMiniaturaCqs 
End Namespace
