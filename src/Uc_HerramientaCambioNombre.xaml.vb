Imports System.IO
Imports System.Runtime
Imports System.Windows
Imports System.Windows.Automation.Peers
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Input
Imports System.Windows.Media
Imports Dll_Wpf_UC_Libreria_2020
Imports Dll_Wpf_UC_Libreria_2020.Util.Command
Imports Dll_Wpf_UC_Libreria_2020.Util.Ficheros.Busquedas
Imports Dll_Wpf_UC_Libreria_2020.Util.IO.Varios
Imports Dll_Wpf_UC_Libreria_2020.Util.Log
Imports Dll_Wpf_UC_Libreria_2020.Util.Numeros
Imports Dll_Wpf_UC_Libreria_2020.Util.NomFic
Imports H_RenameImagenes2021.LayerModelo


''' <summary>
''' Control de usuario de la herramienta que hace el proceso de copia de segudidad
''' </summary>
Public Class Uc_HerramientaCambioNombre
    Inherits UserControl


#Region "Constructor"

    ''' <summary>
    ''' Fields are set before InitializeComponent so that any ZValueChanged raised while the XAML is
    ''' built finds a collection and a name generator that are not Nothing.
    ''' </summary>
    Public Sub New()

        Me.SeEscribeElLog = True
        Me.Contadores = New DiccionarioContadores
        Me.campoColeccionObservableOfItemUnaImagen = New ColeccionObservableOfItemUnaImagen
        ' Created here so AccionCopiaFicheros and Validacion have an object to read before the
        ' first composition.
        Me.objGeneraNuevosNombres = Uc_HerramientaCambioNombreVO.CreateNew

        ' La llamada a InitializeComponent() es necesaria para el Diseñador.
        InitializeComponent()


    End Sub

#End Region


#Region "Atributos de entrada"


    ''' <summary>
    ''' Set to True in the constructor. When False, both processes log to a null logger and no log
    ''' file is written.
    ''' </summary>
    Public Property SeEscribeElLog As Boolean


#End Region

#Region "Atributos de salida"

    ''' <summary>
    ''' Cleared at the start of the copy and again at the start of the rename, so after Aceptar it
    ''' holds the rename counts only.
    ''' </summary>
    Friend ReadOnly Property Contadores As DiccionarioContadores


#End Region

#Region "Acciones set y get de las propiedades"


#Region "Procesos de Copia y Cambio de nombre"

    ''' <summary>
    ''' Each sub-control stores its own state here. The format settings are saved last, after the
    ''' sequence number is restored.
    ''' </summary>
    Public Sub AccionesClosing()

        Me.ControlComboBoxComponerNombreIzquierdo.CaretakerGuardarMemento()
        Me.ControlComboBoxComponerNombreCentro.CaretakerGuardarMemento()
        Me.ControlComboBoxComponerNombreDerecho.CaretakerGuardarMemento()
        Me.ControlComboBoxComponerNombreFicheroExtension.CaretakerGuardarMemento()

        If Me.ControlAjustesDeFormato.ZcheckBoxConservarNumeroSecuencia = True Then
            If Me.objGeneraNuevosNombres IsNot Nothing AndAlso
                Me.objGeneraNuevosNombres.MementoAjustesDeFormato IsNot Nothing AndAlso
                String.IsNullOrWhiteSpace(Me.objGeneraNuevosNombres.MementoAjustesDeFormato.NumeroDeSecuencia) = False Then
                ' While this flag is set, ComponerNombresDeFicheroNuevos returns at once. Any
                ' ZValueChanged raised by writing the sequence number back therefore does not
                ' recompose every name during closing. The flag must be cleared afterwards, or
                ' later changes would never recompose.
                Me.semaforoBloquearFuncionComponerNombresDeFicheroNuevos = True
                Me.ControlAjustesDeFormato.ZNumeroDeSecuencia = Me.objGeneraNuevosNombres.MementoAjustesDeFormato.NumeroDeSecuencia
                Me.semaforoBloquearFuncionComponerNombresDeFicheroNuevos = False
            End If

        End If


        ' This is saved after the sequence number above is restored, so the stored state of
        ' ControlAjustesDeFormato carries that number.
        Me.ControlAjustesDeFormato.CaretakerGuardarMemento()

        Me.ControlCopiaSeguridad.CaretakerGuardarMemento()

        Me.ControlFormatoFechaHora.ZCaretakerGuardarMemento()

    End Sub

    ''' <summary>
    ''' These are bubbling routed events so the hosting window can handle them. The RaiseEvent block
    ''' is empty, so they are raised only through OnBotonAceptarPulsado and OnBotonCancelarPulsado.
    ''' </summary>
    Private Shared ReadOnly ZBotonAceptarPulsadoEventArgs As RoutedEvent = EventManager.RegisterRoutedEvent("ZBotonAceptarPulsado", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(Uc_HerramientaCambioNombre))

    ''' <summary>
    ''' Evento que se dispara de forma externa desde la ventana CON EL BOTÓN BOTÓN ACEPTAR
    ''' </summary>
    Public Custom Event ZBotonAceptarPulsado As RoutedEventHandler
        AddHandler(value As RoutedEventHandler)
            Me.AddHandler(ZBotonAceptarPulsadoEventArgs, value)
        End AddHandler
        RemoveHandler(value As RoutedEventHandler)
            Me.RemoveHandler(ZBotonAceptarPulsadoEventArgs, value)
        End RemoveHandler
        RaiseEvent(sender As Object, e As EventArgs)
        End RaiseEvent
    End Event

    Protected Sub OnBotonAceptarPulsado()
        Me.RaiseEvent(New RoutedEventArgs(Uc_HerramientaCambioNombre.ZBotonAceptarPulsadoEventArgs))
    End Sub


    Private Shared ReadOnly ZBotonCancelarPulsadoEventArgs As RoutedEvent = EventManager.RegisterRoutedEvent("ZBotonCancelarPulsado", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(Uc_HerramientaCambioNombre))

    ''' <summary>
    ''' Evento que se dispara de forma externa desde la ventana CON EL BOTÓN CANCELAR
    ''' </summary>
    Public Custom Event ZBotonCancelarPulsado As RoutedEventHandler
        AddHandler(value As RoutedEventHandler)
            Me.AddHandler(ZBotonCancelarPulsadoEventArgs, value)
        End AddHandler
        RemoveHandler(value As RoutedEventHandler)
            Me.RemoveHandler(ZBotonCancelarPulsadoEventArgs, value)
        End RemoveHandler
        RaiseEvent(sender As Object, e As EventArgs)
        End RaiseEvent
    End Event

    Protected Sub OnBotonCancelarPulsado()
        Me.RaiseEvent(New RoutedEventArgs(Uc_HerramientaCambioNombre.ZBotonCancelarPulsadoEventArgs))
    End Sub

#End Region

#End Region

#Region "Acciones que se lanza en los botónes de la ventana"

    Private Sub BotonAceptarCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        ' The rename pass uses the IsUnNombreValido flags left by the last Validacion call. The
        ' copy runs first because it reads NombreFicheroORIGINAL, which the rename replaces. An
        ' exception from the copy stops both the rename and the event to the window.
        Me.AccionBotonAceptarPulsado()
        e.Handled = True
    End Sub

    ''' <summary>
    ''' WPF re-queries CanExecute often, so Validacion runs repeatedly. Each call rewrites the error
    ''' label, resets IsUnNombreValido on every item and checks the disk for existing target names.
    ''' The Aceptar button is enabled only while it returns True.
    ''' </summary>
    Private Sub BotonAceptarCmd_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        e.CanExecute = Me.Validacion()
        e.Handled = True
    End Sub

    Private Sub BotonCloseCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Me.AccionBotonCancelarPulsado()
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Realiza acciones dentro de este componete y luego lanza el evento para la ventana
    ''' </summary>
    Private Sub AccionBotonAceptarPulsado()

        'Copia de ficheros. 
        ' antes de cambiar el nombre queremos obtener una copia por si falla algo
        Me.AccionCopiaFicheros()

        'Cambio de nombre
        Me.AccionCambioDeNombreDeFicheros()

        'Genera el evento para la ventana ppal
        Me.OnBotonAceptarPulsado()
    End Sub

    ''' <summary>
    ''' Realiza acciones dentro de este componete y luego lanza el evento para la ventana
    ''' </summary>
    Private Sub AccionBotonCancelarPulsado()

        'Genera el evento para la ventana ppal
        Me.OnBotonCancelarPulsado()
    End Sub

#Region "Copia De ficheros Previo al cambio de nombre."
    ''' <summary>
    ''' The method returns without copying when the name generator, the backup memento or the list
    ''' is missing or empty. It also copies nothing unless the backup check box is on and a folder
    ''' is set. In every case the rename still follows.
    ''' </summary>
    Private Sub AccionCopiaFicheros()

        'El cambio del nombre de un fichero puede generar un un fichero destino que YA existe en la misma carpeta

        'Evita que se haga el tratamiento si no hay información valida

        If (Me.objGeneraNuevosNombres Is Nothing) Then Return
        If (Me.objGeneraNuevosNombres.MementoCopiaDeSeguridad Is Nothing) Then Return

        If Me.ZColeccionObservableOfItemUnaImagen Is Nothing Then Return
        If Me.ZColeccionObservableOfItemUnaImagen.Count = 0 Then Return

        '-----------------------------
        ' Identificamos el directorio a trabajar
        ' Preguntamos e identificamos el directorio a trabajar
        ' LOS FICHEROS están en la misma carpeta, no se trabaja con subcarpeta, por eso, obtenemos solo 1 directorio de trabajo.
        ' Para ello, cogemos el primer item de la lista "Modificada" y obtenemos la ruta, que corresponde a el directorio de trabajo


        Me.objGeneraNuevosNombres.MementoCopiaDeSeguridad = Me.ControlCopiaSeguridad.Memento

        '' 2022 03 14 
        'NO es necesario identificar el directorio de trabajo
        'Gracias a la nueva modificacion del control del proceso COPIA de ficheros
        ' yo solo quiero identificar el directorio destino, el de trabajo lo obtengo de la lista...

        'Comparación: Original <> Destino. Deben ser diferentes.
        ' NOTA: Estoy asumiendo que la información dentro del objeto AntAppControlHerramientaCopiaSeguridad es consistente.
        ' No debería haber fallo

        Dim strDirDest As String
        Dim objItemUnaImagen As ItemUnaImagen
        Dim strDirOrigen As String

        Dim loggerSencI As ILogSencillo2020


        ' MementoCopiaDeSeguridad has just been re-read from ControlCopiaSeguridad, so these tests
        ' use the control's current values rather than those from the last name composition.
        If Me.objGeneraNuevosNombres.MementoCopiaDeSeguridad.CheckBoxHacerCopiasDeSeguridad = True Then
            If String.IsNullOrWhiteSpace(Me.objGeneraNuevosNombres.MementoCopiaDeSeguridad.DirectorioDondeSeHaceLaCopia) = False Then

                'El proceso de copia solo se hace si hay elementos en el ListView
                strDirDest = Me.objGeneraNuevosNombres.MementoCopiaDeSeguridad.DirectorioDondeSeHaceLaCopia
                ' The folder is normalized to end in a separator before the comparison; for
                ' example, C:\Copia becomes C:\Copia\.
                If strDirDest.EndsWith(Path.DirectorySeparatorChar) = False Then
                    strDirDest = strDirDest & Path.DirectorySeparatorChar
                End If

                ' Only the first item's folder is taken as the source, and every item is expected
                ' to live in that folder.
                objItemUnaImagen = Me.ZColeccionObservableOfItemUnaImagen(0)
                strDirOrigen = objItemUnaImagen.NombreFicheroORIGINAL.Ruta

                ' ToUpper on both sides makes the comparison case-insensitive, as Windows paths
                ' are. Throwing here aborts Aceptar before any file is copied or renamed.
                If String.Equals(strDirDest.ToUpper, strDirOrigen.ToUpper) Then
                    'Origen y Destino no pueden ser el mismo
                    'La copia por seguridad se sobre escribe sobre los originales
                    'Error grave; luego indico error por pantalla y salgo de la aplicacion
                    Dim strMensaje As String

                    Using sw As New StringWriter
                        sw.WriteLine("Problema de consistencia de datos")
                        sw.WriteLine("El directorio donde se hace la copia,")
                        sw.WriteLine("es el mismo donde están los ficheros originales. ")
                        sw.WriteLine("Directorio original [{0}]", strDirOrigen)
                        sw.WriteLine("Directorio Nuevo    [{0}]", strDirDest)
                        sw.WriteLine("Es una restricción del programa")
                        sw.WriteLine("La copia de ficheros se anula")
                        sw.Flush()
                        strMensaje = sw.ToString
                    End Using

                    Throw New ArgumentException(strMensaje)

                End If

                '++++++++++++++
                ' Inicializamo el loguer y el diccionario que contabiliza 
                Me.Contadores.Clear()

                ' Preparamos el Looger informativo

                Dim strPathFicheroInformative As String = Path.Combine(strDirDest, "InformeProcesoCopiaSeguridad.logLandavel")


                ' With logging off, a null logger is used, so the code below calls the logger
                ' without checks.
                If Me.SeEscribeElLog Then
                    loggerSencI = New LogSencillo2020(New FileInfo(strPathFicheroInformative))
                Else
                    loggerSencI = New LogSencillo2020Null
                End If


                loggerSencI.WriteEntry("--------")
                loggerSencI.WriteEntry("Proceso [{0}]", System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.Name)
                loggerSencI.WriteEntry("--------")
                loggerSencI.WriteEntry("Herramienta de cambio de nombres")
                loggerSencI.WriteEntry("Proceso previo de copia de seguridad")
                loggerSencI.WriteEntry("Este proceso realiza un copia de seguridad de los ficheros que")
                loggerSencI.WriteEntry("  se van a cambiar de nombre en el directorio elegido")

                loggerSencI.WriteEntry("El proceso de copia conserva el nombre original.")
                loggerSencI.WriteEntry("   Pero la ruta cambia porque se copian en una carpeta diferente.")
                loggerSencI.WriteEntry("Si existe otro fichero con el nombre destino de la copia ( el nuevo nombre),")
                loggerSencI.WriteEntry("   el proceso genera un nombre de forma similar a como lo hace Windows,")
                loggerSencI.WriteEntry("   añadiendo al final del nombre la palabra copia y un numero")
                loggerSencI.WriteEntry("   Por ejemplo [uno – copia (2).txt]")

                loggerSencI.WriteEntry("--------")


                loggerSencI.WriteEntry("--------")
                loggerSencI.WriteEntry("Directorio original [{0}]", strDirOrigen)
                loggerSencI.WriteEntry("Directorio Nuevo    [{0}]", strDirDest)
                loggerSencI.WriteEntry("--------")

                '' PREPARAMOS LA CLASE QUE HACE LA COPIA
                Using copiaFicheros As FileCopyCqs2021 = Dll_Wpf_UC_Libreria_2020.Util.IO.Varios.FileCopyCqs2021.CreateNew

                    'Si existe el fichero, SIEMPRE lo renombro para no perder su contenido
                    copiaFicheros.AccionesSiExisteFicheroDestino = FileCopyCqs2021.AccionesSiExisteFicheroDestinoE.AccionCambiaNombreDestinoYaQueExiste

                    ' Every item is counted as FicheroValidoOriginal, selected or not, so that
                    ' counter equals the list size.
                    For Each objItemUnaImagen In Me.ZColeccionObservableOfItemUnaImagen

                        'Hago el proceso de uno en uno y 
                        'lo almaceno en el campo que me lo devuelve
                        Me.Contadores.ZSumarUno(TipoProblemaValidacionE.FicheroValidoOriginal.ToString)

                        Dim strNombreFichero As String
                        Dim strNuevoPathDestinoCopiaFichero As String

                        ' Quiero hacer una copia , solo en los ficheros que están seleccionados
                        If objItemUnaImagen.IsSelected Then

                            ' Obtenemos el nombre actual y el nombre elegido
                            ' El nombre actual en esta nueva carpeta SEGURO que no existe
                            ' No se va a cambiar de nombre, pero si va a estar en otra carpeta diferente ( si no, no se pide hacer una copia)

                            strNombreFichero = objItemUnaImagen.Name

                            '++++++++++++++++++++++++++++++++++++++++
                            ' creo el fichero completo de destino
                            ' como ya tengo el directorio de Origen y el nombre del fichero.....
                            'Los sumo a la ruta

                            strNuevoPathDestinoCopiaFichero = Path.Combine(strDirDest, strNombreFichero)


                            'Proceso de copia
                            copiaFicheros.NombreFicheroOriginal = objItemUnaImagen.NombreFicheroORIGINAL.Clone
                            copiaFicheros.NombreFicheroDestino = New NombreDeFichero2020(strNuevoPathDestinoCopiaFichero)
                            copiaFicheros.ExecuteTrabajo()

                            ' ErrorContent.ToString is called on success as well, so
                            ' ResultadoValidacion must always carry a message.
                            Dim resValidation As ValidationResult
                            resValidation = copiaFicheros.ResultadoValidacion

                            ' Guardo en el diccionario contador el resultado
                            If resValidation.IsValid Then
                                Me.Contadores.ZSumarUno(TipoProblemaValidacionE.CopiaConExito.ToString)
                            Else
                                ' ErrorCopiaConProblemas is also incremented below for unselected
                                ' items, so it does not count only failed copies.
                                Me.Contadores.ZSumarUno(TipoProblemaValidacionE.ErrorCopiaConProblemas.ToString)
                            End If


                            ' atrapo el error 
                            loggerSencI.WriteEntry(resValidation.ErrorContent.ToString)

                        Else
                            'NO está seleccionado.
                            'No se hace nada
                            Me.Contadores.ZSumarUno(TipoProblemaValidacionE.ErrorCopiaConProblemas.ToString)
                            loggerSencI.WriteEntryWarning(String.Format(" Valido [{0,-5}] - Seleccionado [{1,-5}] - El fichero [{2}] No se hace una copia por no estar seleccionado ",
                                                              objItemUnaImagen.IsUnNombreValido,
                                                              objItemUnaImagen.IsSelected,
                                                              objItemUnaImagen.Name))

                        End If


                    Next

                End Using
                'Fin de clase copiaFicheros

                'Resumen con los valores del diccionario contador
                loggerSencI.WriteEntry(Me.Contadores.ZToInforme())

                'Cierro el fichero de log
                loggerSencI.Close()

            End If

        End If


    End Sub

#End Region


#Region "Cambio de nombre de los ficheros del disco y de la colección"
    ''' <summary>
    ''' Item 0 is read with no empty check. This method is reached only from Aceptar, whose
    ''' CanExecute returns False while the collection is empty.
    ''' </summary>
    Private Sub AccionCambioDeNombreDeFicheros()

        'El cambio del nombre de un fichero puede generar un un fichero destino que YA existe en la misma carpeta

        '-----------------------------
        ' Identificamos el directorio a trabajar
        ' Preguntamos e identificamos el directorio a trabajar
        ' LOS FICHEROS están en la misma carpeta, no se trabaja con subcarpeta, por eso, obtenemos solo 1 directorio de trabajo.
        ' Para ello, cogemos el primer item de la lista "Modificada" y obtenemos la ruta, que corresponde a el directorio de trabajo

        Dim objItemUnaImagen As ItemUnaImagen = Me.ZColeccionObservableOfItemUnaImagen(0)
        Dim strDirOrigen As String = objItemUnaImagen.NombreFicheroORIGINAL.Ruta

        '++++++++++++++
        ' Inicializamo el loguer y el diccionario que contabiliza 
        Me.Contadores.Clear()


        ' Preparamos el Looger informativo

        Dim strPathFicheroInformative As String = Path.Combine(strDirOrigen, "InformeProcesoRename.logLandavel")

        ' The rename log is written into the working folder, next to the images; the copy log goes
        ' to the backup folder. Contadores was cleared again above, so after Aceptar it holds only
        ' rename counts.
        Dim loggerSencI As ILogSencillo2020


        If Me.SeEscribeElLog Then
            loggerSencI = New LogSencillo2020(New FileInfo(strPathFicheroInformative))
        Else
            loggerSencI = New LogSencillo2020Null
        End If


        loggerSencI.WriteEntry("--------")
        loggerSencI.WriteEntry("Proceso [{0}]", System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.Name)
        loggerSencI.WriteEntry("--------")
        loggerSencI.WriteEntry("Herramienta de cambio de nombres")
        loggerSencI.WriteEntry("Proceso del cambio de nombres de los ficheros seccionados")
        loggerSencI.WriteEntry("Este proceso realiza el cambio de nombres de los ficheros")
        loggerSencI.WriteEntry("Primero se cambia el nombre en el fichero del disco")
        loggerSencI.WriteEntry("y posteriormente se cambia el nombre en la lista interna que contiene los ficheros.")
        loggerSencI.WriteEntry("Si existe una colisión de nombres, es decir,")
        loggerSencI.WriteEntry("si el nuevo nombre ya existe en el disco, se genera un error")
        loggerSencI.WriteEntry("--------")

        loggerSencI.WriteEntry("--------")
        loggerSencI.WriteEntry("Directorio donde se trabaja [{0}]", strDirOrigen)
        loggerSencI.WriteEntry("--------")

        Dim resValidation As ValidationResult


        'Proceso de cambio de nombre.
        ' Lo hago uno a uno.
        ' Luego consulto el resultado y pongo en el log los errores
        ' quiero hacer un log muy detallado


        Using objCambiNombreDeFicheros As FileRenameCqs2021 = Dll_Wpf_UC_Libreria_2020.Util.IO.Varios.FileRenameCqs2021.CreateNew

            For Each objItemUnaImagen In Me.ZColeccionObservableOfItemUnaImagen

                Me.Contadores.ZSumarUno(TipoProblemaValidacionE.FicheroValidoOriginal.ToString)

                ' Only items that are selected and passed every check of Validacion are renamed.
                If objItemUnaImagen.IsUnNombreValido Then

                    Me.Contadores.ZSumarUno("NombreValido_True")

                    'Sobre estos quiero hacerle el cambio de nombre nombre
                    If objItemUnaImagen.IsSelected Then


                        Me.Contadores.ZSumarUno("Seleccionados_True")

                        objCambiNombreDeFicheros.NombreFicheroOriginal = objItemUnaImagen.NombreFicheroORIGINAL
                        objCambiNombreDeFicheros.NuevoNombreDeFichero = objItemUnaImagen.NombreFicheroMODIFICADO
                        objCambiNombreDeFicheros.ExecuteTrabajo()

                        'Guardo en el diccionario contador el resultado

                        Me.Contadores.ZSumarUno(TipoProblemaValidacionE.CopiaConExito.ToString)

                        ' The counter above is raised before the result is read, so CopiaConExito
                        ' here counts rename attempts.
                        resValidation = objCambiNombreDeFicheros.ResultadoValidacion
                        loggerSencI.WriteEntry(resValidation.ErrorContent.ToString)

                        ' The first failed rename closes the log and throws. Files renamed earlier
                        ' in this loop stay renamed on disk. The collection update below never
                        ' runs, so the collection still shows their old names.
                        If resValidation.IsValid = False Then

                            loggerSencI.Close()

                            'Error grave; luego indico error por pantalla y salgo de la aplicacion
                            Throw New FileCopyException(objItemUnaImagen.NombreFicheroORIGINAL,
                            objItemUnaImagen.NombreFicheroMODIFICADO,
                            objCambiNombreDeFicheros.ResultadoValidacion.ErrorContent.ToString,
                            Nothing)

                        End If

                    Else
                        'NO está seleccionado.
                        'No se hace nada

                        Me.Contadores.ZSumarUno(TipoProblemaValidacionE.ErrorCopiaConProblemas.ToString)

                        Me.Contadores.ZSumarUno("Seleccionados_False")

                        loggerSencI.WriteEntry(MyEventLogEntryType.Warning, String.Format("{0,-12} {1,-5} | - Seleccionado [{2,-5}] - El fichero [{3}] No se cambia de nombre. No esta seleccionado ",
                                                                  "Rename",
                                                                  "False",
                                                                  objItemUnaImagen.IsSelected,
                                                                  objItemUnaImagen.Name))


                    End If

                Else

                    Me.Contadores.ZSumarUno(TipoProblemaValidacionE.ErrorCopiaConProblemas.ToString)
                    Me.Contadores.ZSumarUno("NombreValido_False")

                    loggerSencI.WriteEntry(MyEventLogEntryType.Warning, String.Format("{0,-12} {1,-5} | - Seleccionado [{2,-5}] - El fichero [{3}] No se cambia de nombre.  No es valido ",
                                                                  "Rename",
                                                                  "False",
                                                                  objItemUnaImagen.IsSelected,
                                                                  objItemUnaImagen.Name))

                End If

            Next

        End Using
        ' Fin de la clase objCambiNombreDeFicheros

        loggerSencI.WriteEntry("--------")

        For Each objItemUnaImagen In Me.ZColeccionObservableOfItemUnaImagen

            ' Only a renamed item, selected and valid, takes its new name as the current one. Every
            ' item then has IsSelected and IsUnNombreValido cleared, so a second Aceptar renames
            ' nothing until items are selected again.
            If objItemUnaImagen.IsSelected AndAlso objItemUnaImagen.IsUnNombreValido Then objItemUnaImagen.NombreFicheroORIGINAL = objItemUnaImagen.NombreFicheroMODIFICADO.Clone

            objItemUnaImagen.IsSelected = False
            objItemUnaImagen.IsUnNombreValido = False

            Me.Contadores.ZSumarUno("Colección_Actualizada")

            loggerSencI.WriteEntry(MyEventLogEntryType.Information,
                                   String.Format("Colección Actualizada | - En la colección, se actualiza el nombre original y modificados  [{0}] ",
                                   objItemUnaImagen.Name))

        Next


        loggerSencI.WriteEntry("--------")

        'Resumen con los valores del diccionario contador
        loggerSencI.WriteEntry(Me.Contadores.ZToInforme())

        'Cierro el fichero de log
        loggerSencI.Close()

    End Sub

#End Region

#End Region


#Region "Subrutinas de acciones para reaccionar a los objetos de la ventana"


#Region "Lista de ficheros "

    Private campoColeccionObservableOfItemUnaImagen As ColeccionObservableOfItemUnaImagen

    Public Property ZColeccionObservableOfItemUnaImagen As ColeccionObservableOfItemUnaImagen
        Get
            Return Me.campoColeccionObservableOfItemUnaImagen
        End Get
        Set(value As ColeccionObservableOfItemUnaImagen)

            ' value must not be Nothing. Each new name starts as a copy of the current one, so
            ' items that never get a name composed keep their own.
            For Each objItemUnaImagen As ItemUnaImagen In value
                objItemUnaImagen.NombreFicheroMODIFICADO = objItemUnaImagen.NombreFicheroORIGINAL.Clone
            Next


            Me.campoColeccionObservableOfItemUnaImagen = value
            ' ItemsSource is cleared before reassignment so the ListView drops its old items and
            ' rebinds.
            Me.ListViewListaFicherosOriginales.ItemsSource = Nothing
            Me.ListViewListaFicherosOriginales.ItemsSource = campoColeccionObservableOfItemUnaImagen.ToListIsSelectedTrue

            Me.ListViewListaFicherosConNombreConvertido.ItemsSource = Nothing
            Me.ListViewListaFicherosConNombreConvertido.ItemsSource = campoColeccionObservableOfItemUnaImagen.ToListIsSelectedTrue


            ' Names are recomposed at once so the converted list and the validation reflect the
            ' newly loaded files.
            Me.ComponerNombresDeFicheroNuevos()


        End Set
    End Property


#End Region

#Region "Controles de el proceso para modificar el nombre de los ficheros"

    'Cuando alguno de los componentes hace un cambio, llamo a la función que 
    ' hace el cambio de nombre de todos los elementos de la colección

    Private Sub ControlComboBoxComponerNombreIzquierdo_ZValueChanged(sender As Object, e As RoutedEventArgs) Handles ControlComboBoxComponerNombreCentro.ZValueChanged, ControlComboBoxComponerNombreDerecho.ZValueChanged, ControlComboBoxComponerNombreFicheroExtension.ZValueChanged, ControlComboBoxComponerNombreIzquierdo.ZValueChanged, ControlCopiaSeguridad.ZValueChanged, ControlFormatoFechaHora.ZValueChanged, ControlAjustesDeFormato.ZValueChanged
        ' Any change in any sub-control, including the backup settings, recomposes and revalidates
        ' every name.
        Me.ComponerNombresDeFicheroNuevos()
    End Sub

#End Region

#End Region

#Region "Metodos Privados de ayuda"

    ''' <summary>
    ''' Este bloque logico se lanza cada vez que un ficheros modficia un nombre
    ''' o cada vez que un componente modifica un metodo, por lo que se dispara varias veces
    ''' simultaneas. MUY INEFICIENTE. Cuando yo cambio un fichero, se llama solo una vwz y cuando
    ''' cambio con cualquiera de las listas , se vuelve a llamar tantas veces como elementos hay
    ''' en las listas
    ''' </summary>
    Private objGeneraNuevosNombres As Uc_HerramientaCambioNombreVO

    Private semaforoBloquearFuncionComponerNombresDeFicheroNuevos As Boolean
    ''' <summary>
    ''' All new names are rebuilt from the current state of the sub-controls. Each call gets a fresh
    ''' Uc_HerramientaCambioNombreVO holding their mementos, and AccionCopiaFicheros and Validacion
    ''' read MementoCopiaDeSeguridad from it.
    ''' </summary>
    Public Sub ComponerNombresDeFicheroNuevos()

        'Componer ficheros nuevos
        ' va interconectado a todos las opciones
        Dim hayExcepcion As Boolean


        ' While the flag is set, the call returns without recomposing.
        If Me.semaforoBloquearFuncionComponerNombresDeFicheroNuevos Then Return


        ' Returns when called before InitializeComponent has created the list views.
        If Me.ListViewListaFicherosOriginales Is Nothing Then Return
        If Me.ListViewListaFicherosConNombreConvertido Is Nothing Then Return

        objGeneraNuevosNombres = Uc_HerramientaCambioNombreVO.CreateNew
        objGeneraNuevosNombres.ObjetoUnaImagen = Nothing

        objGeneraNuevosNombres.MementoNombreIzquierdo = Me.ControlComboBoxComponerNombreIzquierdo.Memento
        objGeneraNuevosNombres.MementoNombreCentro = Me.ControlComboBoxComponerNombreCentro.Memento
        objGeneraNuevosNombres.MementoNombreDerecho = Me.ControlComboBoxComponerNombreDerecho.Memento
        objGeneraNuevosNombres.MementoNombreExtension = Me.ControlComboBoxComponerNombreFicheroExtension.Memento
        objGeneraNuevosNombres.MementoFormatoFechaHora = Me.ControlFormatoFechaHora.Memento
        objGeneraNuevosNombres.MementoAjustesDeFormato = Me.ControlAjustesDeFormato.Memento
        objGeneraNuevosNombres.MementoCopiaDeSeguridad = Me.ControlCopiaSeguridad.Memento

        hayExcepcion = False

        ' se crear una lista temporal para que ListViewListaFicherosConNombreConvertido
        Dim listTemporal As New List(Of ItemUnaImagen)


        For Each objItemUnaImagen As ItemUnaImagen In Me.ZColeccionObservableOfItemUnaImagen

            If objItemUnaImagen.IsSelected Then

                ' The flag is set True before composing; Validacion below may clear it again.
                objItemUnaImagen.IsUnNombreValido = True

                objGeneraNuevosNombres.ObjetoUnaImagen = objItemUnaImagen

                ' On the first exception, composing stops and the method returns without
                ' rethrowing. Items already processed keep their new names, the converted list
                ' keeps its old contents and no validation runs.
                Try
                    objGeneraNuevosNombres.ExecuteTrabajo()
                Catch ex As Exception
                    hayExcepcion = True
                    Exit For
                End Try

                listTemporal.Add(objItemUnaImagen)

            End If

        Next

        If hayExcepcion Then Return

        ' The result is ignored; Validacion is called for its effect on the error label and the
        ' IsUnNombreValido flags.
        Me.Validacion()


        ' Only selected items appear, in collection order.
        Me.ListViewListaFicherosConNombreConvertido.ItemsSource = Nothing
        Me.ListViewListaFicherosConNombreConvertido.ItemsSource = listTemporal


    End Sub

    ''' <summary>
    ''' ListView con la lista de ficheros
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub ListViewListaFicherosOriginales_MouseDoubleClick(sender As Object, e As MouseButtonEventArgs)

        Dim control As ListView
        Dim objSeleccionado As ItemUnaImagen
        Dim strTextoseleccionado, strTextoPregunta As String

        control = DirectCast(sender, ListView)
        objSeleccionado = DirectCast(control.SelectedItem, ItemUnaImagen)

        If objSeleccionado Is Nothing Then Return

        strTextoseleccionado = objSeleccionado.NombreFicheroORIGINAL.GetSoloNombreMasExtension
        ' TratarTexto picks the part of the name after its last run of digits. A non-blank result
        ' is placed in the right-hand name part and a system sound confirms it. A blank result
        ' changes nothing.
        strTextoPregunta = Me.TratarTexto(strTextoseleccionado)

        If String.IsNullOrWhiteSpace(strTextoPregunta) = False Then
            ControlComboBoxComponerNombreDerecho.ZTextoSelectedItem = strTextoPregunta
            Dim sonido As New Microsoft.VisualBasic.Devices.Audio
            sonido.PlaySystemSound(System.Media.SystemSounds.Asterisk)
        End If

        e.Handled = True

    End Sub


#End Region


#Region "Menu contextual de la lista"

    Private Sub AccionMenuContextual_QuitarDeLaListaDeCambioDeNombre(sender As Object, e As RoutedEventArgs)
        Me.AuxiliarAccionQuitaDelListWievLaImagenSeleccionada()
    End Sub


    Private Sub AccionMenuContextual_VerLaImagen(sender As Object, e As RoutedEventArgs)
        Me.AuxiliarAccionVerImagenSeleccionada()
    End Sub

    Private Sub ListViewListaFicherosOriginales_KeyDown(sender As Object, e As KeyEventArgs) Handles ListViewListaFicherosOriginales.KeyDown
        ' Delete takes the selected file out of the rename; F4 opens it.
        If e.Key = Key.Delete Then
            Me.AuxiliarAccionQuitaDelListWievLaImagenSeleccionada()
        End If

        If e.Key = Key.F4 Then
            Me.AuxiliarAccionVerImagenSeleccionada()
        End If

    End Sub

    Private Sub AuxiliarAccionVerImagenSeleccionada()

        Dim objFotoSeleccionada As ItemUnaImagen

        objFotoSeleccionada = DirectCast(Me.ListViewListaFicherosOriginales.SelectedItem, ItemUnaImagen)

        If objFotoSeleccionada Is Nothing Then Return

        Try

            Dim uriDeLaFoto As New Uri(objFotoSeleccionada.NombreFicheroORIGINAL.FullName, UriKind.RelativeOrAbsolute)
            Using objVerImagen As New InternetProcessStartUrlCommnad
                objVerImagen.Execute(uriDeLaFoto.AbsoluteUri)
            End Using

        Catch ex As Exception
            Throw
        End Try

    End Sub


    ''' <summary>
    ''' QUita fichero seleccionad de la lista que le pasamos
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub AuxiliarAccionQuitaDelListWievLaImagenSeleccionada()

        'Obtengo el foco actual y el indice seleccionado 
        Dim objListview As ListView
        Dim objFotoSeleccionada As ItemUnaImagen

        Try

            objListview = Me.ListViewListaFicherosOriginales
            objFotoSeleccionada = DirectCast(objListview.SelectedItem, ItemUnaImagen)

            If objFotoSeleccionada Is Nothing Then Return

            ' Removing only clears IsSelected, so the item stays in the collection. Both lists are
            ' then rebuilt from the selected items, so it vanishes from both.
            objFotoSeleccionada.IsSelected = False


            '' coloco los nombres de los ficheros nuevos
            Me.ComponerNombresDeFicheroNuevos()

            Me.ListViewListaFicherosOriginales.ItemsSource = Nothing
            Me.ListViewListaFicherosOriginales.ItemsSource = campoColeccionObservableOfItemUnaImagen.ToListIsSelectedTrue



            ' This replaces the list that ComponerNombresDeFicheroNuevos has just assigned.
            Me.ListViewListaFicherosConNombreConvertido.ItemsSource = Nothing
            Me.ListViewListaFicherosConNombreConvertido.ItemsSource = campoColeccionObservableOfItemUnaImagen.ToListIsSelectedTrue


            ' The list shows only selected items, so a count of zero means none remain to rename.
            If objListview.Items.Count = 0 Then
                Me.ButtonAceptar.IsEnabled = False
            End If

        Catch ex As Exception

            'hago un throw, porque no debe pasar nada, para controlar los fallos.
            Throw

        End Try

    End Sub

#End Region

#Region "Validacion"

    ''' <summary>
    ''' Returns the name without its extension, cut after its last pair of consecutive digits plus
    ''' one following "_" and then one "-". Example: "IMG_20210314_fiesta.jpg" gives the base
    ''' "IMG_20210314_fiesta" (19 characters). The last digit pair starts at index 10, so the
    ''' position is 11. Index 12 is "_", so the position becomes 12, and the result is Substring(13)
    ''' = "fiesta". A name ending in digits, such as "foto_2021.jpg", gives position 8 of 9
    ''' characters and returns empty. A name with no digit pair is returned whole, unless its second
    ''' character is "_" or "-".
    ''' </summary>
    Private Function TratarTexto(paramTexto As String) As String
        If String.IsNullOrWhiteSpace(paramTexto) Then Return String.Empty

        Dim strRespuesta As String = String.Empty

        Try


            ' Buscar la última aparición del punto
            Dim indicePunto As Integer = paramTexto.LastIndexOf("."c)
            Dim strPathFile As String

            ' Si no se encuentra el punto, usar la cadena completa
            If indicePunto = -1 Then
                strPathFile = paramTexto
            Else
                ' Tomar la subcadena antes del último punto
                strPathFile = paramTexto.Substring(0, indicePunto)
            End If

            ' Iterar sobre la cadena para encontrar la última aparición de dos dígitos consecutivos
            Dim posicionDigitos As Integer
            ' posicionDigitos keeps the index of the second digit of the last pair found. It stays
            ' 0 when there is none.
            For i As Integer = 0 To strPathFile.Length - 2
                Dim actual As Char = strPathFile(i)
                Dim siguiente As Char = strPathFile(i + 1)

                If Char.IsDigit(actual) AndAlso Char.IsDigit(siguiente) Then
                    ' Se encontraron dos dígitos consecutivos
                    posicionDigitos = i + 1
                End If
            Next

            'Ahora me puede quedar uno mas por eliminar que es guion
            If posicionDigitos + 1 < strPathFile.Length AndAlso strPathFile(posicionDigitos + 1) = "_"c Then posicionDigitos = posicionDigitos + 1
            ' The "_" test comes before the "-" test. So "_-" is skipped as a pair, but "-_" only
            ' loses the "-".
            If posicionDigitos + 1 < strPathFile.Length AndAlso strPathFile(posicionDigitos + 1) = "-"c Then posicionDigitos = posicionDigitos + 1

            ' Verificar si encontramos dos dígitos consecutivos
            If posicionDigitos >= strPathFile.Length - 1 Then
                strRespuesta = String.Empty
            Else
                ' Mostrar la cadena a partir de la posición donde se encontraron los dos dígitos consecutivos
                'Pregunto si ha encontrado o no dígitos en el path del fichero
                'Si los ha encontrado en el path del fichero, sumo + 1 porque el primer caracter
                'de "posicioDigito" es el primer valor numérico encontrado y no me interesa
                If posicionDigitos = 0 Then
                    ' posicionDigitos = 0 here means no digit pair was found, so the whole base
                    ' name is returned.
                    strRespuesta = strPathFile
                Else
                    strRespuesta = strPathFile.Substring(posicionDigitos + 1)
                End If
            End If


        Catch ex As Exception
            strRespuesta = String.Format("Error - [TratarTexto] - {0} ", ex.Message)
        End Try
        Return strRespuesta
    End Function


    ''' <summary>
    ''' The checks run in order, and each runs only if all earlier ones passed. The label therefore
    ''' shows the first failing category, and items that would fail a later check are not flagged
    ''' yet.
    ''' </summary>
    Private Function Validacion() As Boolean
        Dim respuesta As Boolean

        Me.LabelDescripcionDeErrores.Content = String.Empty
        Me.LabelDescripcionDeErrores.Background = Brushes.White

        If Me.ZColeccionObservableOfItemUnaImagen Is Nothing Then Return False
        If Me.ZColeccionObservableOfItemUnaImagen.Count = 0 Then Return False


        ' Every flag is reset to True first so flags from an earlier call do not linger.
        For i As Integer = 0 To Me.ZColeccionObservableOfItemUnaImagen.Count - 1
            Me.ZColeccionObservableOfItemUnaImagen(i).IsUnNombreValido = True
        Next

        '___________________________________________________________
        respuesta = True

        ' ver si hay nombres duplicados

        ' Recorrer todos los elementos
        For i As Integer = 0 To Me.ZColeccionObservableOfItemUnaImagen.Count - 1
            ' Recorrer todos los elementos
            For j As Integer = 0 To Me.ZColeccionObservableOfItemUnaImagen.Count - 1
                'Ignorar al menos el mismo elementos
                If i = j Then
                    'Continua con la siguientes iteración del bucle FOR mas iterno 
                    Continue For
                End If

                'obtengo los 2 elementos correspondiente a los indices de i j
                Dim objItemUnaImagen_i As ItemUnaImagen = Me.ZColeccionObservableOfItemUnaImagen(i)
                Dim objItemUnaImagen_j As ItemUnaImagen = Me.ZColeccionObservableOfItemUnaImagen(j)

                'si los 2 fichero están seleccionados........
                ' An empty new name is no duplicate: check C below reports it.
                If objItemUnaImagen_i.IsSelected AndAlso objItemUnaImagen_j.IsSelected AndAlso Not objItemUnaImagen_i.NombreFicheroMODIFICADO.IsEmpty Then


                    'Ahora le pongo el nombre que me devuelven las funciones privadas de ayuda
                    If NombreDeFichero2020.Equals(objItemUnaImagen_i.NombreFicheroMODIFICADO, objItemUnaImagen_j.NombreFicheroMODIFICADO) Then
                        '' Hay fichero con el mismo nombre
                        respuesta = False
                        ' Both items of a duplicate pair are flagged, and each pair is seen twice,
                        ' as (i, j) and (j, i). n items give n×(n−1) comparisons; for example, 100
                        ' items give 9,900.
                        objItemUnaImagen_i.IsUnNombreValido = False
                        objItemUnaImagen_j.IsUnNombreValido = False
                        Me.LabelDescripcionDeErrores.Content = "A) PROBLEMA: Ficheros (nuevos) con el nombre duplicado en la lista"
                        Me.LabelDescripcionDeErrores.Background = Brushes.LightPink

                    End If
                    '___________________________________________________________



                End If


            Next

        Next

        '___________________________________________________________
        ' ver si hay nombres duplicados

        ' Recorrer todos los elementos
        If respuesta Then
            For i As Integer = 0 To Me.ZColeccionObservableOfItemUnaImagen.Count - 1
                ' Recorrer todos los elementos
                For j = 0 To Me.ZColeccionObservableOfItemUnaImagen.Count - 1

                    Dim objItemUnaImagen_Original As ItemUnaImagen = Me.ZColeccionObservableOfItemUnaImagen(i)
                    Dim objItemUnaImagen_Modificado As ItemUnaImagen = Me.ZColeccionObservableOfItemUnaImagen(j)


                    ' solo pregunto los modificados porque lo qeu estoy comprobando es si algno 
                    ' hay mas de uno con la misma Modificacion. Y los nombres nuevos son los qeu yo quiero
                    ' se puedan elegir. 

                    'si los 2 fichero están seleccionados........
                    If objItemUnaImagen_Modificado.IsSelected Then


                        ' i = j is not skipped, so a selected item whose new name equals its own
                        ' current name also fails here. Any item, selected or not, whose current
                        ' name equals a selected item's new name is flagged.
                        If NombreDeFichero2020.Equals(objItemUnaImagen_Original.NombreFicheroORIGINAL, objItemUnaImagen_Modificado.NombreFicheroMODIFICADO) Then
                            ' Hay fichero con el mismo nombre
                            respuesta = False
                            objItemUnaImagen_Original.IsUnNombreValido = False
                            objItemUnaImagen_Modificado.IsUnNombreValido = False
                            Me.LabelDescripcionDeErrores.Content = "B) PROBLEMA: Ficheros nuevos y viejos con el mismo nombre "
                            Me.LabelDescripcionDeErrores.Background = Brushes.LightSalmon

                        End If

                        '___________________________________________________________
                    End If

                Next
            Next

        End If

        '___________________________________________________________
        'Ver si hay nombres sin opo
        '___________________________________________________________

        'La segunda validación. Ver ficheros con NOMBRE NUEVO SIN INFORMACION
        If respuesta Then
            For i As Integer = 0 To Me.ZColeccionObservableOfItemUnaImagen.Count - 1
                Dim objItemUnaImagen As ItemUnaImagen = Me.ZColeccionObservableOfItemUnaImagen(i)

                'si los 2 fichero están seleccionados........
                If objItemUnaImagen.IsSelected Then

                    ' The disk check below reads NombreFicheroFileInfo without a null test. It is
                    ' only reached after this check passed.
                    If objItemUnaImagen.NombreFicheroMODIFICADO Is Nothing OrElse
                        objItemUnaImagen.NombreFicheroMODIFICADO.NombreFicheroFileInfo Is Nothing Then
                        'NOMBRE de fichero no informado. No va..
                        respuesta = False
                        objItemUnaImagen.IsUnNombreValido = False
                        Me.LabelDescripcionDeErrores.Content = "C) PROBLEMA: Nombres de ficheros NO son correctos"
                        Me.LabelDescripcionDeErrores.Background = Brushes.Red
                    End If

                    '___________________________________________________________
                End If


            Next

        End If


        '___________________________________________________________
        'Pregunto que los ficheros con el NUEVO NOMBRE no existen
        '___________________________________________________________

        If respuesta Then
            For i As Integer = 0 To Me.ZColeccionObservableOfItemUnaImagen.Count - 1
                Dim objItemUnaImagen As ItemUnaImagen = Me.ZColeccionObservableOfItemUnaImagen(i)

                'si los 2 fichero están seleccionados........
                If objItemUnaImagen.IsSelected Then

                    ' This hits the disk once per selected item on every validation.
                    If objItemUnaImagen.NombreFicheroMODIFICADO.NombreFicheroFileInfo.Exists Then
                        respuesta = False
                        objItemUnaImagen.IsUnNombreValido = False
                        Me.LabelDescripcionDeErrores.Content = "D) PROBLEMA: Ficheros nuevos que YA EXISTEN en el disco"
                        Me.LabelDescripcionDeErrores.Background = Brushes.Orange
                    End If

                    '___________________________________________________________
                End If


            Next

        End If

        '___________________________________________________________
        'CopiaDeSeguridad
        'hay que ver si realmente se hace copia de seguridad
        '___________________________________________________________

        If respuesta Then
            If Me.objGeneraNuevosNombres.MementoCopiaDeSeguridad.CheckBoxHacerCopiasDeSeguridad = True Then
                ' A blank folder in the snapshot is re-read from ControlCopiaSeguridad before it
                ' is treated as missing.
                If String.IsNullOrWhiteSpace(Me.objGeneraNuevosNombres.MementoCopiaDeSeguridad.DirectorioDondeSeHaceLaCopia) Then
                    'Voy a forzar la salida del control memento para que lea el valor y no use el memento
                    Me.objGeneraNuevosNombres.MementoCopiaDeSeguridad = Me.ControlCopiaSeguridad.Memento
                End If
                If String.IsNullOrWhiteSpace(Me.objGeneraNuevosNombres.MementoCopiaDeSeguridad.DirectorioDondeSeHaceLaCopia) = False Then
                    Dim strDirDest As String
                    Dim objItemUnaImagen As ItemUnaImagen
                    Dim strDirOrigen As String
                    strDirDest = Me.objGeneraNuevosNombres.MementoCopiaDeSeguridad.DirectorioDondeSeHaceLaCopia

                    If strDirDest.EndsWith(Path.DirectorySeparatorChar) = False Then
                        strDirDest = strDirDest & Path.DirectorySeparatorChar
                    End If

                    objItemUnaImagen = Me.ZColeccionObservableOfItemUnaImagen(0)
                    strDirOrigen = objItemUnaImagen.NombreFicheroORIGINAL.Ruta


                    ' This is the same source-folder rule as the copy: the first item's folder is
                    ' compared case-insensitively with the separator-terminated destination.
                    If String.Equals(strDirDest.ToUpper, strDirOrigen.ToUpper) Then
                        'Origen y Destino no pueden ser el mismo
                        'La copia por seguridad se sobre escribe sobre los originales
                        respuesta = False
                        Me.LabelDescripcionDeErrores.Content = "D) PROBLEMA: LA RUTA para la copia de seguridad es el MISMA que la original"
                        Me.LabelDescripcionDeErrores.Background = Brushes.Goldenrod
                    End If

                Else
                    'no hay ruta válida
                    respuesta = False
                    ' Reached only when the path is still blank after that re-read.
                    Me.LabelDescripcionDeErrores.Content = "E) PROBLEMA: LA RUTA copia de seguridad NO existe"
                    Me.LabelDescripcionDeErrores.Background = Brushes.Brown

                End If

            End If

        End If

        Return respuesta

    End Function

#End Region

#Region "Sincronización de Scrooll horizontal y vertica de los ficheros original y Modificados"
    ''' <summary>
    ''' Semáforo que controla que no haya recursion
    ''' </summary>
    Private SemaforoScrollChanged As Boolean

    Private Sub ScrollViewerListaOriginal_ScrollChanged(sender As Object, e As ScrollChangedEventArgs) Handles ScrollViewerListaOriginal.ScrollChanged
        'control semáforo
        If SemaforoScrollChanged Then Return
        ' Scrolling the other viewer raises its ScrollChanged, which would scroll this one back.
        ' The shared flag makes that echo return at once.
        SemaforoScrollChanged = True

        ' ScrollChanged is a bubbling routed event, so scrolling inside the ListView's own scroll
        ' viewer also reaches this handler. Only the outer viewer's offsets are mirrored.
        If sender Is ScrollViewerListaOriginal Then
            ScrollViewerListaModificada.ScrollToVerticalOffset(e.VerticalOffset)
            ScrollViewerListaModificada.ScrollToHorizontalOffset(e.HorizontalOffset)
        End If
        SemaforoScrollChanged = False
        e.Handled = True
    End Sub


    Private Sub ScrollViewerListaModificada_ScrollChanged(sender As Object, e As ScrollChangedEventArgs) Handles ScrollViewerListaModificada.ScrollChanged
        'control semáforo
        If SemaforoScrollChanged Then Return
        SemaforoScrollChanged = True

        If sender Is ScrollViewerListaModificada Then
            ScrollViewerListaOriginal.ScrollToVerticalOffset(e.VerticalOffset)
            ScrollViewerListaOriginal.ScrollToHorizontalOffset(e.HorizontalOffset)
        End If
        SemaforoScrollChanged = False
        e.Handled = True
    End Sub


#End Region

#Region "Sincronizacion de la selección de los listview"

    Private Sub ListViewListaFicherosOriginales_SelectionChanged(sender As Object, e As SelectionChangedEventArgs) Handles ListViewListaFicherosOriginales.SelectionChanged

        'control semáforo
        If SemaforoScrollChanged Then Return
        ' This shares the flag with the scroll handlers. Assigning SelectedItem on the other list
        ' raises its SelectionChanged, which then returns early instead of assigning back. A
        ' scroll raised while the selection is being copied is not mirrored.
        SemaforoScrollChanged = True

        Dim control As ListView


        control = DirectCast(sender, ListView)
        Me.ListViewListaFicherosConNombreConvertido.SelectedItem = control.SelectedItem

        SemaforoScrollChanged = False
        e.Handled = True


    End Sub


    Private Sub ListViewListaFicherosConNombreConvertido_SelectionChanged(sender As Object, e As SelectionChangedEventArgs) Handles ListViewListaFicherosConNombreConvertido.SelectionChanged
        'control semáforo
        If SemaforoScrollChanged Then Return
        SemaforoScrollChanged = True


        Dim control As ListView

        control = DirectCast(sender, ListView)


        ' The selection is copied across by object, so it only takes effect when the other list
        ' holds that same item.
        Me.ListViewListaFicherosOriginales.SelectedItem = control.SelectedItem

        SemaforoScrollChanged = False
        e.Handled = True

    End Sub


#End Region


End Class
