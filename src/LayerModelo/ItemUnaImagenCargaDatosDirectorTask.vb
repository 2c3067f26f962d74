Option Explicit On
Option Infer On
Option Strict On

Imports System.Globalization
Imports System.IO
Imports System.Threading
Imports Dll_Wpf_UC_Libreria_2020.Util.Log
Imports Dll_Wpf_UC_Libreria_2020.Util.Task


Namespace LayerModelo
  Public Class ItemUnaImagenCargaDatosDirectorTask
    Inherits VariablesTaskBase
    Implements Dll_Wpf_UC_Libreria_2020.Util.Interfaces.ICommandSencilla

#Region "Control del LOG del Task"

    Const ESCRIBO_EL_INFORME_LOG As Boolean = True
    Const NOMBRE_FICHERO_LOG As String = "InformeGeneracionMiniaturasMasExif"
    Dim Log As ILogSencillo2020


    ''' <summary>
    ''' Es True si escribe un fichero de informe Log
    ''' </summary>
    Public Property SeEscribeElLog As Boolean

#End Region

    'Este informa guarda el resultado que podamos obtener en el proceso de las clases que llaman y validan
    'Como este proceso no tiene comprobaciones por ser la lista inicial validada, no suele haber errores 
    ' - Excepciones por ejemplo
    '   o Fallos de disco o I´O
    '   o Problema de Memoria 

    ''' <summary>
    ''' Informe para cada uno de los ficheros de imagenes, los valores Exif
    ''' </summary>
    Public ReadOnly Contadores As Dll_Wpf_UC_Libreria_2020.Util.Numeros.DiccionarioContadores

    ''' <summary>
    ''' Respuesta a la validación si existiera
    ''' </summary>
    Public ReadOnly Property MyResultadoValidacionPersonalizada As Dll_Wpf_UC_Libreria_2020.Util.Ficheros.Busquedas.ResultadoValidacionPersonalizada

    ''' <summary>
    ''' Lista originaria de ficheros a examinar
    ''' </summary>
    ''' <returns></returns>
    Public ReadOnly Property ListaFicherosInicialFI As New List(Of System.IO.FileInfo)

    ''' <summary>
    ''' Lista de imagenes tratadas con sus valores, o solo su fichero si hubiera fallado alguno de ellos
    ''' </summary>
    ''' <returns></returns>
    Public ReadOnly Property ListaItemUnaImagenFinal As List(Of ItemUnaImagen) = New List(Of ItemUnaImagen)

    ''' <summary>
    ''' The file list starts empty, so an instance from CreateNew cannot run until files are added
    ''' to ListaFicherosInicialFI.
    ''' </summary>
    Protected Sub New()
      Contadores = New Dll_Wpf_UC_Libreria_2020.Util.Numeros.DiccionarioContadores
      SeEscribeElLog = ESCRIBO_EL_INFORME_LOG
    End Sub

    ''' <summary>
    ''' Creamos uno nuevo 
    ''' </summary>
    ''' <returns></returns>
    Public Shared Function CreateNew() As ItemUnaImagenCargaDatosDirectorTask
      Return New ItemUnaImagenCargaDatosDirectorTask
    End Function

    ''' <summary>
    ''' Creamos uno nuevo con una lista inicial de Ficheros
    ''' </summary>
    ''' <returns></returns>
    Public Shared Function Create(paramListaFicherosInicialFI As List(Of System.IO.FileInfo)) As ItemUnaImagenCargaDatosDirectorTask
      Return New ItemUnaImagenCargaDatosDirectorTask(paramListaFicherosInicialFI)
    End Function

    ''' <summary>
    ''' Creamos uno, pero a partir de una colección de tipo ObservableCollection
    ''' Esta colección la traemos de WPF, y si la pasaramos directamente,  se cargaría la clase y 
    ''' ya ninguna referencia seria la misma aunque distinta
    ''' Tenemos que traer los ficheros a una colección nueva
    ''' </summary>
    ''' <param name="paramListaFicherosInicialObservable"></param>
    ''' <returns></returns>
    Public Shared Function Create(paramListaFicherosInicialObservable As System.Collections.ObjectModel.ObservableCollection(Of System.IO.FileInfo)) As ItemUnaImagenCargaDatosDirectorTask
      ' El valor devuelto es correcto y coincide con la lista [paramListaFicherosInicialObservable]
      Return New ItemUnaImagenCargaDatosDirectorTask(paramListaFicherosInicialObservable)
    End Function

    ''' <summary>
    ''' Creamos uno nuevo con una lista inicial de Ficheros
    ''' </summary>
    ''' <returns></returns>
    Public Sub New(paramListaFicherosInicialFI As List(Of System.IO.FileInfo))
      ' Nothing for the CancellationToken gives the default token, so cancellation is never
      ' checked. A Nothing progress object turns off all progress reports.
      Me.New(paramListaFicherosInicialFI, Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Creamos uno, pero a partir de una colección de tipo ObservableCollection
    ''' </summary>
    ''' <param name="paramListaFicherosInicialObservable"></param>
    Public Sub New(paramListaFicherosInicialObservable As System.Collections.ObjectModel.ObservableCollection(Of System.IO.FileInfo))
      Me.New(paramListaFicherosInicialObservable, Nothing, Nothing)
    End Sub

    Public Sub New(paramListaFicherosInicialFI As List(Of System.IO.FileInfo),
                   paramProgress As IProgress(Of Dll_Wpf_UC_Libreria_2020.Util.Numeros.PorcentajeRealizadoEventArgs),
                   paramTokenCancelacion As CancellationToken)
      Me.New()
      Me.Progress = paramProgress
      Me.TokenCancelacion = paramTokenCancelacion
      ' The caller's list itself is kept, not a copy, so changes made to it later change what the
      ' task processes. If Nothing is passed, CanExecute returns False.
      _ListaFicherosInicialFI = paramListaFicherosInicialFI
    End Sub

    Public Sub New(paramListaFicherosInicialObservable As System.Collections.ObjectModel.ObservableCollection(Of System.IO.FileInfo),
                   paramProgress As IProgress(Of Dll_Wpf_UC_Libreria_2020.Util.Numeros.PorcentajeRealizadoEventArgs),
                   paramTokenCancelacion As CancellationToken)
      Me.New()
      Me.Progress = paramProgress
      Me.TokenCancelacion = paramTokenCancelacion
      ' The ObservableCollection is copied into the task's own list, so later changes to the WPF
      ' collection do not alter the work. The FileInfo objects themselves are shared.
      ListaFicherosInicialFI.Clear()
      For Each itemFI As FileInfo In paramListaFicherosInicialObservable
        ListaFicherosInicialFI.Add(itemFI)
      Next

    End Sub

#Region "Interface ICommand Sencillo "


    'Implementación de ICommand
    Public Event CanExecuteChanged As EventHandler Implements Dll_Wpf_UC_Libreria_2020.Util.Interfaces.ICommandSencilla.CanExecuteChanged

    ''' <summary>
    ''' This starts as True, so the first CanExecute that returns True raises no event. The first
    ''' one that returns False does raise it.
    ''' </summary>
    Dim campoCanExecuteAnterior As Boolean = True

    ''' <summary>
    ''' Calling this can raise CanExecuteChanged whenever the answer differs from the last call, so
    ''' it is not free of side effects.
    ''' </summary>
    Public Function CanExecute() As Boolean Implements Dll_Wpf_UC_Libreria_2020.Util.Interfaces.ICommandSencilla.CanExecute

      Dim valorDevolver As Boolean = True
      If Me.ListaFicherosInicialFI Is Nothing OrElse Me.ListaFicherosInicialFI.Count < 1 Then
        valorDevolver = False
      End If

      ' ---
      ' Lo tenemos que hacer asi para que se actualize los botones que contienen a este comando, por ejemplo
      If Not System.Object.Equals(campoCanExecuteAnterior, valorDevolver) Then
        campoCanExecuteAnterior = valorDevolver
        RaiseEvent CanExecuteChanged(Me, New EventArgs)
      End If

      Return valorDevolver
    End Function

    Public Sub ExecuteTrabajo() Implements Dll_Wpf_UC_Libreria_2020.Util.Interfaces.ICommandSencilla.ExecuteTrabajo
      HacerElTrabajoCargaDatosImagenes()
    End Sub

    Private Sub HacerElTrabajoCargaDatosImagenes()
      Try
        '---------------------
        ' ¿Se puede hacer el trabajo?

        If Not Me.CanExecute Then

          ' A token equal to the default CancellationToken can never be cancelled, so the
          ' cancellation checks are skipped whenever no token was supplied.
          if not me.TokenCancelacion = New System.Threading.CancellationToken() Then

            if me.TokenCancelacion.IsCancellationRequested Then
              me.TaskStatus = System.Threading.Tasks.TaskStatus.Canceled

              ' The result object is first created further down, so on a first run it is still
              ' Nothing here; on a later run it holds the previous result, which is overwritten.
              if me.MyResultadoValidacionPersonalizada IsNot Nothing then
                me.MyResultadoValidacionPersonalizada.IsValid = false
                me.MyResultadoValidacionPersonalizada.TipoProblema = Dll_Wpf_UC_Libreria_2020.Util.Ficheros.Busquedas.TipoProblemaValidacionE.Cancelacion
                me.MyResultadoValidacionPersonalizada.DescripcionProblema = "Tarea cancelada por el usuario"
              End If

            End If

          End If
          ' ------
          ' informo del PORCENTAJE
          If Me.Progress IsNot Nothing Then
            campoPorcentajeTextoInformacion = "[Carga datos imágenes] Terminado porque los datos de entrada no son correctos"
            ProcentajeEvent.Valor100Por100 = CLng(If(Me.ListaFicherosInicialFI?.Count, 0))
            ProcentajeEvent.ValorParcial = 0
            ProcentajeEvent.Identificador = Me.campoPorcentajeTextoInformacion
            Me.Progress.Report(ProcentajeEvent)
          End If

          If Not Me.TokenCancelacion.IsCancellationRequested Then Me.TaskStatus = TaskStatus.Faulted

          Exit Sub
        End If

        '-----------------------
        ' Configuro el objeto resultados 
        _MyResultadoValidacionPersonalizada = Dll_Wpf_UC_Libreria_2020.Util.Ficheros.Busquedas.ResultadoValidacionPersonalizada.CreateNew

        Me.TaskStatus = TaskStatus.WaitingForActivation

        Me.IsBusy = True

        '----------------------------
        ' Limpio las colecciones
        Me.Contadores.Clear()

        '----------------------------
        ' Colección para la salida de datos
        Dim LocListaItemUnaImagenFinal As New List(Of ItemUnaImagen)


        ' Control de la cancelación
        If Not Me.TokenCancelacion = New System.Threading.CancellationToken() Then

          if me.TokenCancelacion.IsCancellationRequested Then
            me.TaskStatus = System.Threading.Tasks.TaskStatus.Canceled

            me.MyResultadoValidacionPersonalizada.IsValid = false
            me.MyResultadoValidacionPersonalizada.TipoProblema = Dll_Wpf_UC_Libreria_2020.Util.Ficheros.Busquedas.TipoProblemaValidacionE.Cancelacion
            me.MyResultadoValidacionPersonalizada.DescripcionProblema = "Tarea cancelada por el usuario"

            ' Exit Sub inside the Try still runs the Finally block, so IsBusy returns to False and
            ' any open log is closed on every early exit.
            Exit Sub
          End If

        End If

        ' ------
        ' informo del PORCENTAJE
        If Me.Progress IsNot Nothing Then
          campoPorcentajeTextoInformacion = "[Carga datos imágenes] Iniciado"
          ProcentajeEvent.Valor100Por100 = CLng(Me.ListaFicherosInicialFI.Count)
          ProcentajeEvent.ValorParcial = 0
          ProcentajeEvent.Identificador = Me.campoPorcentajeTextoInformacion
          Me.Progress.Report(ProcentajeEvent)
        End If

        '--------------------------
        ' Primer paso 
        ' Escribe en el fichero LOG
        Me.TaskStatus = TaskStatus.Running

        ' Primer paso, inicio el Log
        If SeEscribeElLog Then
          ' When no report is wanted, a log object that writes nothing is used instead, so the
          ' later WriteEntry calls need no checks.
          Log = New LogSencillo2020(NOMBRE_FICHERO_LOG)
        Else
          Log = New LogSencillo2020Null
        End If

        Log.WriteEntry("--------")
        ' The declaring type's name is the class name, so the log header stays correct if the
        ' class is renamed.
        Log.WriteEntry("Proceso [{0}]", System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.Name)
        Log.WriteEntry("--------")
        Log.WriteEntry(" Este proceso analiza una lista de ficheros")
        Log.WriteEntry(" Selecciona unicamente las imágenes ")
        Log.WriteEntry(" Y la guarda en la clase [LayerModelo.ItemUnaImagen] ")
        Log.WriteEntry("--------")
        Log.WriteEntry(" Luego calcula su {Imagen miniatura} ")
        Log.WriteEntry(" Y después los valores Exif de la imagen")
        Log.WriteEntry("--------")
        Log.WriteEntry(" Evidentemente lee el fichero del disco para calcular la miniatura y los valores Exif")
        Log.WriteEntry(" Y por lo tanto, pueden ocurrir errores por problemas de falta de permisos para acceso,")
        Log.WriteEntry(" si es ReadOnly. Hidden o System.")
        Log.WriteEntry(" Por diseño, este problema no debe ocurrir, porque la lista de ficheros ya esta controlada y es correcta y valida")
        Log.WriteEntry("--------")
        Log.WriteEntry("--------")

        '---------------------
        ' Segundo paso: Valido los ficheros iniciales y me quedo con los que son imágenes

        Dim MySeleccionImageCqs As New H_RenameImagenes2021.Util.Net.ColeccionSeleccionImagenesCqs() With {.ListaFicherosInicialFI = Me.ListaFicherosInicialFI}
        MySeleccionImageCqs.ExecuteTrabajo()

#Region "Comentario"
        ' Declaro la lista final y le asigno el resultado como lista de objetos de tipo [ItemUnaImagen]
        ' Esta clase no contiene ningún FI hasta el momento, es un proceso de carga de datos
#End Region
        ' Only the files kept by the image selection become items. Each item starts with just its
        ' FileInfo, and the thumbnail and Exif data are filled in below.
        For Each item As System.IO.FileInfo In MySeleccionImageCqs.ListaFicherosImagenesFinalFI
          LocListaItemUnaImagenFinal.Add(New ItemUnaImagen(item))
        Next

        ' Control de la cancelación
        If Not Me.TokenCancelacion = New System.Threading.CancellationToken() Then

          if me.TokenCancelacion.IsCancellationRequested Then
            me.TaskStatus = System.Threading.Tasks.TaskStatus.Canceled

            me.MyResultadoValidacionPersonalizada.IsValid = false
            me.MyResultadoValidacionPersonalizada.TipoProblema = Dll_Wpf_UC_Libreria_2020.Util.Ficheros.Busquedas.TipoProblemaValidacionE.Cancelacion
            me.MyResultadoValidacionPersonalizada.DescripcionProblema = "Tarea cancelada por el usuario"

            Log.WriteEntryWarning("Tarea cancelada por el usuario")
            Exit Sub
          End If

        End If

        '------------------
        ' informo del RESULTADO DE LECTURA EN EL PORCENTAJE
        ' el mensaje lo indicamos en el mensaje para WPF
        campoPorcentajeTextoInformacion = $"He encontrado ({LocListaItemUnaImagenFinal.Count,4}) imágenes"

        If Me.Progress IsNot Nothing Then
          ' From here on the total is the number of images, not the number of files received. For
          ' example, 40 files of which 25 are images give a total of 25.
          ProcentajeEvent.Valor100Por100 = CLng(LocListaItemUnaImagenFinal.Count)
          ProcentajeEvent.ValorParcial = 0
          ProcentajeEvent.Identificador = Me.campoPorcentajeTextoInformacion
          Me.Progress.Report(ProcentajeEvent)
        End If

        ' Escribe el Log
        Log.WriteEntry(campoPorcentajeTextoInformacion)


        '----------------
        ' Si no hay nada, me voy
        If LocListaItemUnaImagenFinal.Count > 0 Then

          '---------
          ' Tercer paso: Voy imagen a imagen y la calculo la miniatura y sus valores Exif

          ' Las clases que necesito son
          Dim MiImagenCalculaMiniatura As ImagenCalculaMiniaturaCqs = ImagenCalculaMiniaturaCqs.CreateNew()
          ' Both helpers are created once and reused for every image. Each pass sets their input
          ' again before calling ExecuteTrabajo.
          Dim MiImagenCalculoDeSusMetadatos As ImagenCalculoDeSusMetadatosCqs = ImagenCalculoDeSusMetadatosCqs.CreateNew()

          Dim UnaImagen As ItemUnaImagen

          ' Voy uno a uno, para hacer los calculos
          For index As Integer = 0 To LocListaItemUnaImagenFinal.Count - 1

            ' --------------
            ' Se trata de una clase error grave, por lo que es preciso que este la lista ok
            ' y si por lo que fuera hubiera ficheros de disco ReadOnly o Hidden, no pudiéramos leerlos
            ' Deberíamos ponerlo en la lista de errores y no dejar continuar el proceso, tal y como hemos 
            ' diseñado esta clase.
            '
            ' En vez de poner un proceso de error que no pretendemos en ningún momento, vamos a confiar en el
            ' examen inicial de la lista


            ' Control de la cancelación
            If Not Me.TokenCancelacion = New System.Threading.CancellationToken() Then

              if me.TokenCancelacion.IsCancellationRequested Then
                me.TaskStatus = System.Threading.Tasks.TaskStatus.Canceled

                me.MyResultadoValidacionPersonalizada.IsValid = false
                me.MyResultadoValidacionPersonalizada.TipoProblema = Dll_Wpf_UC_Libreria_2020.Util.Ficheros.Busquedas.TipoProblemaValidacionE.Cancelacion
                me.MyResultadoValidacionPersonalizada.DescripcionProblema = "Tarea cancelada por el usuario"

                Log.WriteEntryWarning("Tarea cancelada por el usuario")
                Exit Sub
              End If

            End If

            ' Tengo que hacer el trabajo
            UnaImagen = LocListaItemUnaImagenFinal(index)

            ' Informo y SUMO UNO AL CONTADOR GENÉRICO
            Me.Contadores.ZSumarUno(Dll_Wpf_UC_Libreria_2020.Util.Ficheros.Busquedas.TipoProblemaValidacionE.ValorNoInicializado.ToString())

            If UnaImagen Is Nothing Then
              ' This exception is caught by the Catch below and ends the whole run as
              ' ProblemaExcepcion, not as a single failed image.
              Throw New ArgumentNullException("Control paranoico -  Esto es un error no computable :-) ")
            End If


            ' El trabajo comienza aquí
            ' Calculo la imagen miniatura
            MiImagenCalculaMiniatura.NombreFichero = UnaImagen.NombreFicheroORIGINAL

            MiImagenCalculaMiniatura.ExecuteTrabajo()

            ' A failed thumbnail does not stop the image. The Exif step still runs, and the item
            ' shows the error image, frozen like any thumbnail made here.
            If MiImagenCalculaMiniatura.IsValid Then
              Me.Contadores.ZSumarUno("ImagenMiniatura_Ok")
              UnaImagen.ImagenMiniatura = MiImagenCalculaMiniatura.GetImagenMiniatura
            Else
              Me.Contadores.ZSumarUno("ImagenMiniatura_Error")
              UnaImagen.ImagenMiniatura = MiImagenCalculaMiniatura.GetImagenMiniaturaError
            End If

            ' Mensaje de avance del proceso 
            ' informo del PORCENTAJE
            campoPorcentajeTextoInformacion = MiImagenCalculaMiniatura.ResultadoValidacion.ErrorContent.ToString
            If Me.Progress IsNot Nothing Then
              ' ValorParcial is the zero-based index and is reported before the image is finished,
              ' so with 25 images the last report reads 24 of 25.
              ProcentajeEvent.ValorParcial = CLng(index)
              ProcentajeEvent.Identificador = Me.campoPorcentajeTextoInformacion
              Me.Progress.Report(ProcentajeEvent)
            End If

            ' Escribe el Log
            Log.WriteEntry(campoPorcentajeTextoInformacion)

            ' Ahora calculo los datos Exif
            MiImagenCalculoDeSusMetadatos.UnaImagen = UnaImagen
            MiImagenCalculoDeSusMetadatos.ExecuteTrabajo()

            If MiImagenCalculoDeSusMetadatos.IsValid Then
              Me.Contadores.ZSumarUno("CalculadorExif_Ok")
              ' The item is swapped for the instance held by the metadata class, and that instance
              ' is written back into the list at this index.
              UnaImagen = MiImagenCalculoDeSusMetadatos.UnaImagen
            Else
              Me.Contadores.ZSumarUno("CalculadorExif_Error")
            End If

            ' Mensaje de avance del proceso 
            ' informo del PORCENTAJE
            campoPorcentajeTextoInformacion = MiImagenCalculoDeSusMetadatos.ResultadoValidacion.ErrorContent.ToString
            If Me.Progress IsNot Nothing Then
              ' This second report reuses the same event object and its ValorParcial. Only the
              ' text changes, so the bar does not move between the thumbnail and the Exif step.
              ProcentajeEvent.Identificador = Me.campoPorcentajeTextoInformacion
              Me.Progress.Report(ProcentajeEvent)
            End If

            ' Escribe el Log
            Log.WriteEntry(campoPorcentajeTextoInformacion)

            ' Actualizo el fichero 
            LocListaItemUnaImagenFinal(index) = UnaImagen


          Next

          '------
          ' El trabajo ha terminado , me deshago de los recursos utilizados

          MiImagenCalculaMiniatura.Dispose()
          MiImagenCalculoDeSusMetadatos.Dispose()

        End If

        '-----------
        ' Actualizo la variable con los contenidos ya definitivos, también cuando no hay imágenes
        _ListaItemUnaImagenFinal = LocListaItemUnaImagenFinal

        '------------------
        ' acabado

        Log.WriteEntry(Me.Contadores.ZToInforme)

        Me.TaskStatus = TaskStatus.RanToCompletion

      Catch ex As Exception
        Dim sErr As String
        Using sw As New StringWriter(CultureInfo.CurrentCulture)
          sw.WriteLine("----")
          sw.WriteLine("{0,-16} [{1}]", "Fecha local ", DateTime.Now.ToString("F", CultureInfo.CurrentCulture))
          sw.WriteLine("ERROR {0} > {1} > {2}", System.Reflection.MethodBase.GetCurrentMethod.Module.Name, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.Name, System.Reflection.MethodBase.GetCurrentMethod.Name)
          sw.WriteLine("Error no previsto en el proceso (TASK) de carga de imágenes miniaturas y valores Exif.")
          sw.WriteLine("Mensaje de error del sistema:")
          If ex Is Nothing Then
            sw.WriteLine("Problema, el valor de la excepción recibida es Null")
          Else
            If ex.GetType Is Nothing Then
              sw.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
            Else
              sw.WriteLine("GetType: [{0}]", ex.GetType().ToString())
            End If
            sw.WriteLine("Message: [{0}]", ex.Message)
          End If

          sw.WriteLine("/ Eof")
          sw.Flush()
          sErr = sw.ToString()
        End Using

        ' informo del PORCENTAJE
        If Me.Progress IsNot Nothing Then
          campoPorcentajeTextoInformacion = "Error"
          ' In the error path the total is set to 100 and the progress is set to 0. The full error
          ' text travels in Identificador rather than the short "Error" text.
          ProcentajeEvent.Valor100Por100 = 100L
          ProcentajeEvent.ValorParcial = 0
          ProcentajeEvent.Identificador = sErr
          Me.Progress.Report(ProcentajeEvent)
        End If

        Log?.WriteEntryError(sErr)
        ' The same error text also goes to the application-wide log, so it is kept even when
        ' SeEscribeElLog is False.
        My.Application.WriteEntryError(sErr)

        If MyResultadoValidacionPersonalizada Is Nothing Then _MyResultadoValidacionPersonalizada = Dll_Wpf_UC_Libreria_2020.Util.Ficheros.Busquedas.ResultadoValidacionPersonalizada.CreateNew
        MyResultadoValidacionPersonalizada.IsValid = False
        MyResultadoValidacionPersonalizada.TipoProblema = Dll_Wpf_UC_Libreria_2020.Util.Ficheros.Busquedas.TipoProblemaValidacionE.ProblemaExcepcion
        MyResultadoValidacionPersonalizada.DescripcionProblema = sErr

      Finally

        If Log IsNot Nothing Then
          Log.Close()
        End If

        Me.IsBusy = False

      End Try

    End Sub

    ''' <summary>
    ''' This report reads the published result list, so after a cancelled run it shows the previous
    ''' run's images.
    ''' </summary>
    Public Function ToInforme() As String
      Dim sInforme As String
      Using sw = New StringWriter(CultureInfo.CurrentCulture)
        sw.WriteLine("----")
        sw.WriteLine("{0,-50}: [{1}]", " Clase", System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.Name)
        sw.WriteLine("{0,-50}: [{1}]", " - Fecha local ", DateTime.Now.ToString("F"))
        sw.WriteLine("{0,-50}: [{1}]", " - Se escribe el informe Log                    ", SeEscribeElLog)
        sw.WriteLine("-------------------------------------")

        If Me.ListaFicherosInicialFI Is Nothing OrElse Me.ListaFicherosInicialFI.Count < 1 Then
          ' The ,4 width only pads. The longer warning text is written in full and is not cut
          ' short.
          sw.WriteLine("{0,-30}: [{1,4}]", " - Ficheros iniciales recibidos ", "¡¡ PROBLEMA !! No se ha recibido ninguno")
        Else
          sw.WriteLine("{0,-30}: [{1,4}]", " - Ficheros iniciales recibidos ", Me.ListaFicherosInicialFI.Count)
        End If
        sw.WriteLine("--------")

        If Me.ListaItemUnaImagenFinal Is Nothing OrElse Me.ListaItemUnaImagenFinal.Count < 1 Then
          sw.WriteLine("No hay ninguna imagen listados")
          sw.WriteLine("{0,-30}: [{1,4}]", " - Ficheros imágenes Tratados   ", "¡¡ PROBLEMA !! No existe ninguno")
        Else
          sw.WriteLine("{0,-30}: [{1,4}]", " - Ficheros imágenes Tratados   ", Me.ListaItemUnaImagenFinal.Count)
        End If
        sw.WriteLine("--------")

        sw.WriteLine(" /Eof")

        sw.Flush()

        sInforme = sw.ToString()
      End Using

      Return sInforme

    End Function

#End Region

  End Class
End Namespace
