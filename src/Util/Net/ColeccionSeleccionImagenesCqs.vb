' Filters a list of FileInfo entries down to those an image validation rule accepts, exposing the
' work through the ICommandSencilla pair CanExecute and ExecuteTrabajo. Callers fill
' ListaFicherosInicialFI, either through the list constructor or Create, or by setting the
' property, and then call ExecuteTrabajo. The result lands in ListaFicherosImagenesFinalFI. Each
' run opens a log, which is a real LogSencillo2020 or a null logger depending on SeEscribeElLog.
' Each run tallies counts in Contadores, writes the summary to the log, and closes the log in a
' Finally block on every path, including the early exit and the rethrown exception.
Imports Dll_Wpf_UC_Libreria_2020.Util.Ficheros.Busquedas
Imports Dll_Wpf_UC_Libreria_2020.Util.Interfaces
Imports Dll_Wpf_UC_Libreria_2020.Util.Log
Imports Dll_Wpf_UC_Libreria_2020.Util.Net.ValidationRule
Imports Dll_Wpf_UC_Libreria_2020.Util.Numeros
Imports System.Globalization
Imports System.IO
Imports System.Reflection
Imports System.Windows.Controls
Namespace Util.Net
Public Class ColeccionSeleccionImagenesCqs
    Implements ICommandSencilla
    ''' <summary>
    ''' The input list, read by both CanExecute and the filter; a Nothing or empty list disables the
    ''' command and makes a run log an error and stop.
    ''' </summary>
    Public Property ListaFicherosInicialFI As List(Of FileInfo)
    ''' <summary>
    ''' The output list, which the filter clears and refills on every run that gets past the
    ''' empty-input guard.
    ''' </summary>
    Public Property ListaFicherosImagenesFinalFI As List(Of FileInfo)
    Public Property SeEscribeElLog As Boolean
    Dim log As ILogSencillo2020
    ''' <summary>
    ''' Counters are keyed by TipoProblemaValidacionE names and are never reset in this class, so a
    ''' second run on the same instance adds its counts to the first run's totals.
    ''' </summary>
    Friend ReadOnly Property Contadores As DiccionarioContadores = New DiccionarioContadores

    Public Sub New()
        ListaFicherosInicialFI = New List(Of FileInfo)
        ListaFicherosImagenesFinalFI = New List(Of FileInfo)
        SeEscribeElLog = True
    End Sub

    Public Shared Function CreateNew() As ColeccionSeleccionImagenesCqs
        Return New ColeccionSeleccionImagenesCqs
    End Function
    Public Shared Function Create(paramListaFicherosINICIAL As List(Of FileInfo)) As ColeccionSeleccionImagenesCqs
        Return New ColeccionSeleccionImagenesCqs(paramListaFicherosINICIAL)
    End Function
    ''' <summary>
    ''' Stores the caller's list reference as the input. SeEscribeElLog is not set here, so it keeps
    ''' its Boolean default of False and runs go to the null logger unless the caller turns logging
    ''' on.
    ''' </summary>
    Public Sub New(paramListaFicherosINICIAL As List(Of FileInfo))
        ListaFicherosInicialFI = paramListaFicherosINICIAL
        ListaFicherosImagenesFinalFI = New List(Of FileInfo)
    End Sub

    Public Event CanExecuteChanged As EventHandler Implements ICommandSencilla.CanExecuteChanged
    ''' <summary>
    ''' Holds the last result CanExecute reported, so CanExecuteChanged fires only on a transition.
    ''' </summary>
    Dim campoCanExecuteAnterior As Boolean = True '// 20180428 el valor ha de ser true, y nnca Nothing (ha dado error) No sé si Nothing sea False, pero uso en todos los Controles al comando y sin referencia explicita a estas instrucciones
    ''' <summary>
    ''' Returns False for a Nothing or empty input list. Starting from True, a first call with an
    ''' empty list raises CanExecuteChanged and returns False; a later call with three files raises
    ''' it again and returns True.
    ''' </summary>
    Public Function CanExecute() As Boolean Implements ICommandSencilla.CanExecute
        Dim bUnResultado As Boolean = True
        If ListaFicherosInicialFI Is Nothing OrElse ListaFicherosInicialFI.Count < 1 Then
            '// 20230423 Se supone que no se entra nunca, es el modo de deshabilitar visualmente los controles
            bUnResultado = False
        End If
        If Equals(campoCanExecuteAnterior, bUnResultado) = False Then
            campoCanExecuteAnterior = bUnResultado
            RaiseEvent CanExecuteChanged(Me, New EventArgs)
        End If
        Return bUnResultado
    End Function

    Public Sub ExecuteTrabajo() Implements ICommandSencilla.ExecuteTrabajo
        ComprobarSiSonImagenes()
    End Sub
    ''' <summary>
    ''' Order of work: choose a logger, write the header, guard against empty input, then validate
    ''' each file, collect the accepted ones and count outcomes, and finally log the counter report.
    ''' </summary>
    Private Sub ComprobarSiSonImagenes()
        Dim rutinaNombreLog = "InformeSeleccionImagenes"
        If SeEscribeElLog Then
            log = New LogSencillo2020(rutinaNombreLog)
        Else
            log = New LogSencillo2020Null
        End If
        log.WriteEntry("--------")
        log.WriteEntry("Proceso [{0}]", {MethodBase.GetCurrentMethod.DeclaringType.Name})
        log.WriteEntry("--------")
        log.WriteEntry(" Este proceso analiza una lista de fichero File Info")
        log.WriteEntry(" Y busca los que por su extension deben ser imágenes")
        log.WriteEntry(" No comprueba que el fichero exista en el disco")
        log.WriteEntry(" Tampoco comprueba si se tienen permisos para acceso,")
        log.WriteEntry(" si es ReadOnly. Hidden o System.")
        log.WriteEntry(" Devuelve una colección de ficheros File Info que son imágenes")
        log.WriteEntry("--------")
        Try
            ' Exit Sub inside the Try still runs the Finally, so the log is closed even when there
            ' is nothing to process.
            If ListaFicherosInicialFI Is Nothing OrElse ListaFicherosInicialFI.Count < 1 Then
                Using swUna As New StringWriter(CultureInfo.CurrentCulture)
                    swUna.WriteLine("----")
                    swUna.WriteLine("ERROR {0} > {1} > {2}", MethodBase.GetCurrentMethod.Module.Name, MethodBase.GetCurrentMethod.DeclaringType.Name, MethodBase.GetCurrentMethod.Name)
                    swUna.WriteLine("Problema detectado: ")
                    swUna.WriteLine("La lista inicial recibida (Lista original) tiene un valor NULL, o esta vacía")
                    swUna.WriteLine("La operación de búsqueda de imágenes NO puede realizarse ")
                    swUna.WriteLine("/ Eof")
                    swUna.Flush()
                    log.WriteEntryError(swUna.ToString, "..//..//..//02_Modelo_Layer/02_06_Modelo/ColeccionSeleccionImagenesCqs.vb")
                End Using
                Exit Sub
            End If
            ' Clearing here means the output reflects only the current input, not earlier runs.
            ListaFicherosImagenesFinalFI.Clear()
            Using vldAsunto As New MimeTypeEsImagenValidationRule
                Dim rsValidacion As ValidationResult = ValidationResult.ValidResult
                For Each ficInfoUno In ListaFicherosInicialFI
                    ' NumeroDeVeces counts every file examined, so it should equal the sum of the
                    ' SonUnaImagen and ExtensionNoValida counts after the loop.
                    Contadores.ZSumarUno(TipoProblemaValidacionE.NumeroDeVeces.ToString)
                    rsValidacion = vldAsunto.Validate(ficInfoUno)
                    If rsValidacion.IsValid Then
                        ListaFicherosImagenesFinalFI.Add(ficInfoUno)
                        Contadores.ZSumarUno(TipoProblemaValidacionE.SonUnaImagen.ToString)
                        ' Both branches log the rule's ErrorContent, so the rule supplies a
                        ' message for accepted files as well as rejected ones.
                        log.WriteEntry(MyEventLogEntryType.Success, rsValidacion.ErrorContent.ToString)
                    Else
                        '// Como a todos se les supone extensión no ocurrirá nunca
                        Contadores.ZSumarUno(TipoProblemaValidacionE.ExtensionNoValida.ToString)
                        log.WriteEntry(MyEventLogEntryType.Warning, rsValidacion.ErrorContent.ToString)
                    End If
                Next
            End Using
            log.WriteEntry(Contadores.ZToInforme)
        Catch ex As Exception
            Dim msgLocal As String
            Using swUna As New StringWriter(CultureInfo.CurrentCulture)
                swUna.WriteLine("----")
                swUna.WriteLine("{0,-16} [{1}]", "Fecha local ", DateTime.Now.ToString("F", CultureInfo.CurrentCulture))
                swUna.WriteLine("ERROR {0} > {1} > {2}", MethodBase.GetCurrentMethod.Module.Name, MethodBase.GetCurrentMethod.DeclaringType.Name, MethodBase.GetCurrentMethod.Name)
                swUna.WriteLine("Error no previsto en el proceso de búsqueda de ficheros de imagen.")
                swUna.WriteLine("Mensaje de error del sistema:")
                If ex Is Nothing Then
                    swUna.WriteLine("Problema, el valor de la excepción recibida es Null")
                Else
                    If ex.GetType Is Nothing Then
                        swUna.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
                    Else
                        swUna.WriteLine("GetType: [{0}]", ex.GetType.ToString)
                    End If
                    swUna.WriteLine("Message: [{0}]", ex.Message)
                End If
                swUna.WriteLine("/ Eof")
                swUna.Flush()
                msgLocal = swUna.ToString
            End Using
            log.WriteEntryError(msgLocal)
            Throw
        Finally
            log.Close()
        End Try
    End Sub
End Class
End Namespace
