Imports System.ComponentModel
Imports System.Globalization
Imports System.IO
Imports System.Reflection
Imports Dll_Wpf_UC_Libreria_2020.Util
Imports Dll_Wpf_UC_Libreria_2020.Util.Interfaces
Imports H_RenameImagenes2021.LayerModelo


''' <summary>
''' Value object that builds one new file name for ObjetoUnaImagen from the left, center and right
''' mementos, then advances the sequence number. Each call to ExecuteTrabajo produces one name and
''' one sequence step.
''' </summary>
Public Class Uc_HerramientaCambioNombreVO
    Implements ICommandSencilla

#Region "Campos"

    'Este campo/value object de Uc_HerramientaCambioNombreVO_PictureFrame
    Property ObjetoUnaImagen As LayerModelo.ItemUnaImagen

#Region "Value Objects"
    'En los procesamientos de actualización automática de resultados guardo el valor de la selección que tiene
    Property MementoNombreIzquierdo As ComboBoxMemento
    Property MementoNombreCentro As ComboBoxMemento
    Property MementoNombreDerecho As ComboBoxMemento
    Property MementoNombreExtension As ComboBoxMemento
    Property MementoFormatoFechaHora As FormatoFechaHoraMemento
    Property MementoAjustesDeFormato As AjustesDeFormatoMemento
    Property MementoCopiaDeSeguridad As CopiaDeSeguridadMemento

#End Region

#End Region

#Region "Constructores (tres y uno protegido)"
    ''' <summary>
    ''' Every memento is created here, so instances from CreateNew, Create and New(image) always
    ''' have non-null mementos. Create reaches this constructor through its object initializer.
    ''' </summary>
    Protected Sub New()
        'LLamada al constructor base System.Object
        ObjetoUnaImagen = Nothing
        MementoNombreIzquierdo = ComboBoxMemento.CreateNew
        MementoNombreCentro = ComboBoxMemento.CreateNew
        MementoNombreDerecho = ComboBoxMemento.CreateNew
        MementoNombreExtension = ComboBoxMemento.CreateNew
        MementoFormatoFechaHora = FormatoFechaHoraMemento.CreateNew
        MementoAjustesDeFormato = AjustesDeFormatoMemento.CreateNew
        MementoCopiaDeSeguridad = CopiaDeSeguridadMemento.CreateNew
    End Sub

    'CreateNew es una función de fábrica.
    Public Shared Function CreateNew() As Uc_HerramientaCambioNombreVO
        Return New Uc_HerramientaCambioNombreVO
    End Function

    Public Shared Function Create(paramObjetoUnaImagen As ItemUnaImagen) As Uc_HerramientaCambioNombreVO
        Return New Uc_HerramientaCambioNombreVO With {.ObjetoUnaImagen = paramObjetoUnaImagen}
    End Function

    Sub New(paramObjetoUnaImagen As LayerModelo.ItemUnaImagen)
        Me.New()
        Me.ObjetoUnaImagen = paramObjetoUnaImagen
    End Sub

#End Region

#Region "****  Implementación interface ICommand."
    Public Event CanExecuteChanged As EventHandler Implements ICommandSencilla.CanExecuteChanged
    Private campoCanExecuteAnterior As Boolean = True

    Public Function CanExecute() As Boolean Implements ICommandSencilla.CanExecute

        Dim resultado As Boolean = True
        ' CanExecuteChanged is raised only when the result differs from the previous call. The
        ' stored value starts as True, so a first call that returns True raises nothing.
        If Me.ObjetoUnaImagen Is Nothing OrElse Me.ObjetoUnaImagen.NombreFicheroORIGINAL.IsEmpty Then
            'Si no hay ficheros a procesar no podemos hacer nada
            resultado = False
        End If

        'Control de evento RaiseEventCanExecuteChangeCambia al DataContex
        'Se ha cambiado el estado de si se puede ejecutar o no
        If Me.campoCanExecuteAnterior = resultado Then
            ' No hay cambios
        Else
            'Ha habido un cambio
            Me.campoCanExecuteAnterior = resultado
            RaiseEvent CanExecuteChanged(Me, New EventArgs)
        End If

        Return resultado
    End Function

    ''' <summary>
    ''' Per-instance lock, so it only serializes calls on the same object. Inside it, building the
    ''' name and advancing the sequence happen as one step, so two callers cannot take the same
    ''' number.
    ''' </summary>
    Private ReadOnly messagesLock As New Object

    Public Sub ExecuteTrabajo() Implements ICommandSencilla.ExecuteTrabajo
        GeneraNombreNuevoDeUNfichero()
    End Sub

    Private Sub GeneraNombreNuevoDeUNfichero()

        If Me.ObjetoUnaImagen.NombreFicheroORIGINAL Is Nothing Then Exit Sub
        If Me.ObjetoUnaImagen.NombreFicheroORIGINAL.IsEmpty Then Exit Sub

        'Puede haber datos procedentes de Form1 llamada delegateCargaMetadatosYsKey()
        'Y también de btnTomarNombreDeLaCarpeta_Click()
        '-Ponemos el LOCK---------------------------------------------
        SyncLock messagesLock

            Dim strIzquierda As String = AuxiliarTratarComboBoxNombre(Me.MementoNombreIzquierdo, Me.MementoAjustesDeFormato, Me.MementoFormatoFechaHora, Me.ObjetoUnaImagen)
            Dim strCentro As String = AuxiliarTratarComboBoxNombre(Me.MementoNombreCentro, Me.MementoAjustesDeFormato, Me.MementoFormatoFechaHora, Me.ObjetoUnaImagen)

            'Insertar Subrayado y guion se excluyen mútuamente
            'Esto no simpre ha sido así.
            If Me.MementoAjustesDeFormato.InsertarSubrayado AndAlso Me.MementoAjustesDeFormato.InsertarGuion Then Me.MementoAjustesDeFormato.InsertarGuion = False

            ' Insertar subrayado en la cadena central si procede
            If Me.MementoAjustesDeFormato.InsertarSubrayado Then
                ' Only a non-blank center or right part gets a separator, and the left part never
                ' does. Example: "Viaje", "0001" and a blank right part give "Viaje_0001".
                If Not String.IsNullOrWhiteSpace(strCentro) Then
                    strCentro = "_" & strCentro
                End If
            End If

            'Insertar un guion a la izquierda de la cadena central si procede
            If Me.MementoAjustesDeFormato.InsertarGuion Then
                If Not String.IsNullOrWhiteSpace(strCentro) Then
                    strCentro = "-" & strCentro
                End If
            End If

            Dim strDerecha As String = AuxiliarTratarComboBoxNombre(Me.MementoNombreDerecho, Me.MementoAjustesDeFormato, Me.MementoFormatoFechaHora, Me.ObjetoUnaImagen)

            'La parte central y derecha del nombre puede llevar un guión o subrayado de separación

            ' Insertar subrayado en la cadena derecha si procede
            If Me.MementoAjustesDeFormato.InsertarSubrayado Then
                If Not String.IsNullOrWhiteSpace(strDerecha) Then
                    strDerecha = "_" & strDerecha
                End If
            End If

            'Insertar un guion a la izquierda de la cadena derecha si procede
            If Me.MementoAjustesDeFormato.InsertarGuion Then
                If Not String.IsNullOrWhiteSpace(strDerecha) Then
                    strDerecha = "-" & strDerecha
                End If
            End If


            'Construimos el nombre nuevo
            Dim nombreNuevo As String = String.Concat(strIzquierda, strCentro, strDerecha)

            'Si el nombre nuevo viene vacío le damos el valor del número de secuencia para que no quede un nombre vacío
            If String.IsNullOrWhiteSpace(nombreNuevo) Then
                nombreNuevo = Me.MementoAjustesDeFormato.NumeroDeSecuencia
            End If

            'Añadimos la extensión
            'Simplemente ponemos en minúsculas, mayúsculas o lo dejamos como estaba original 
            Select Case Me.MementoNombreExtension.SelectedIndex
                Case 0
                    nombreNuevo = String.Concat(nombreNuevo, Me.ObjetoUnaImagen.NombreFicheroORIGINAL.Extension)
                Case 1
                    nombreNuevo = String.Concat(nombreNuevo, Me.ObjetoUnaImagen.NombreFicheroORIGINAL.Extension.ToLower)
                Case 2
                    nombreNuevo = String.Concat(nombreNuevo, Me.ObjetoUnaImagen.NombreFicheroORIGINAL.Extension.ToUpper)
                Case Else
                    Throw New ArgumentOutOfRangeException("ComboBoxComponerNombreBaseMemento.SelectedIndex", Me.MementoNombreExtension.SelectedIndex, "Objeto [MementoNombreExtension] tiene un valor extraño en [SelectedIndex]")
            End Select


            'Ponemos el path
            nombreNuevo = String.Concat(Me.ObjetoUnaImagen.NombreFicheroORIGINAL.Ruta, nombreNuevo)

            'Ponemos el nombre nuevo en el objeto que trabaja algunas propiedades de nombre
            Me.ObjetoUnaImagen.NombreFicheroMODIFICADO.Reset()
            Try
                'Recordemos que aquí comienza a trabajar la validación del nombre de fichero
                Me.ObjetoUnaImagen.NombreFicheroMODIFICADO.NombreCompletoFicheroString = nombreNuevo
            Catch ex As Exception
            End Try

            ' The increment comes after the name is built, so the name uses the number as it was
            ' before this call.
            Me.AuxiliarSumarUnoAlNumeroDeSecuencia()
        End SyncLock
        '-Quitamos el LOCK---------------------------------------------

    End Sub

    'Getsiona si en la selección del combo hay que devolver cadena vacía, Fecha, Original o la selección del usuario
    Private Function AuxiliarTratarComboBoxNombre(paramInterfaceComboBoxComponerNombreMemento As IComboBoxMemento,
                                                  paramMementoAjustesDeFormato As AjustesDeFormatoMemento,
                                                  paramMementoFormatoFechaHora As FormatoFechaHoraMemento,
                                                  paramObjetoUnaImagen As LayerModelo.ItemUnaImagen) As String
        Dim resultado As String = String.Empty

        Try
            'Selecciona si usar el campo Ajustado en el Formulario o usar otro tipo de campo.
            Select Case paramInterfaceComboBoxComponerNombreMemento.SelectedIndex
                ' -1 is handled the same way as 0 and uses whatever text is in the combo.
                Case -1
                    'Cuando pierde el control puede venir el valor SelectionChanged=-1
                    resultado = paramInterfaceComboBoxComponerNombreMemento.TextoSelectedItem
                Case 0
                    'El item 0 es el TEXTO PERSONAL
                    'Si hay un texto lo cojemos de cadenaCombo1
                    resultado = paramInterfaceComboBoxComponerNombreMemento.TextoSelectedItem
                Case 1
                    'El item 1 es Num. Secuencia
                    'Ya ha sido actualizado si es preciso así que lo cojemos del formulario
                    resultado = paramMementoAjustesDeFormato.NumeroDeSecuencia
                Case 2
                    'El item 2 es Fecha de creación de la fotografía.
                    'Si no hay fecha de toma de la imagen usamos la fecha actual
                    Dim cadenaFecha As String
                    ' Without a capture date, today's short date string is used. Parsing it back
                    ' gives today at midnight, so any time fields in the format show 00:00:00.
                    If paramObjetoUnaImagen.ExifFechaTomaImagen Is Nothing Then
                        cadenaFecha = Date.Now.ToShortDateString
                    Else
                        cadenaFecha = paramObjetoUnaImagen.ExifFechaTomaImagen
                    End If

                    ' Date.Parse uses the current culture, so the capture date text must be in a
                    ' form that culture accepts.
                    Dim fechaConFormatoDeSistema As Date = Date.Parse(cadenaFecha)

                    ' Aplicar el formato elegido por el usuario
                    Dim formatoaveriguado As String = paramMementoFormatoFechaHora.DosTextoSelectedItem

                    'El formato Fecha llega formato "aaaa_MM_dd" y se pasa a "yyyy_MM_dd"
                    formatoaveriguado = AuxiliarFormatoParaCadenaFechaStringFormat(formatoaveriguado)

                    'Notas sobre el formateo de la cadena fecha
                    ' https://learn.microsoft.com/es-es/dotnet/visual-basic/developing-apps/programming/computer-resources/how-to-format-dates-and-times
                    ' https://learn.microsoft.com/es-es/dotnet/standard/base-types/custom-date-and-time-format-strings

                    resultado = fechaConFormatoDeSistema.ToString(formatoaveriguado, CultureInfo.CurrentCulture)
                Case 3
                    'El item 3 es nombre de archivo original sin la extensión
                    'En este caso sí que puede ser blanco y lo más sencillo es meter cadena vacía y punto.
                    If paramObjetoUnaImagen.NombreFicheroORIGINAL Is Nothing Then
                        resultado = String.Empty
                    Else
                        If paramObjetoUnaImagen.NombreFicheroORIGINAL.IsEmpty Then
                            resultado = String.Empty
                        Else
                            resultado = paramObjetoUnaImagen.NombreFicheroORIGINAL.GetFileNameWithoutExtension
                        End If
                    End If

                Case 4
                    'El item 4 es la fecha del sistema con la hora
                    Dim fechaMomentoDeLaOperacionConFormatoDeSistema As Date = Date.Now


                    Dim formatoaveriguado As String = paramMementoFormatoFechaHora.DosTextoSelectedItem

                    'El formato Fecha llega formato "aaaa_MM_dd" y se pasa a "yyyy_MM_dd"
                    formatoaveriguado = AuxiliarFormatoParaCadenaFechaStringFormat(formatoaveriguado)

                    'Notas sobre el formateo de la cadena fecha
                    ' https://learn.microsoft.com/es-es/dotnet/visual-basic/developing-apps/programming/computer-resources/how-to-format-dates-and-times
                    ' https://learn.microsoft.com/es-es/dotnet/standard/base-types/custom-date-and-time-format-strings

                    resultado = fechaMomentoDeLaOperacionConFormatoDeSistema.ToString(formatoaveriguado, CultureInfo.CurrentCulture)
                ' An index outside -1..4 does not throw. The message text is returned and becomes
                ' part of the new file name.
                Case Else
                    'Si llego aquí es que algo está mal pasando. Pero para que no se pare el programa retorno un mensaje de error
                    resultado = $"Problema encontrado. Valor SelectedItem del comboBox [{paramInterfaceComboBoxComponerNombreMemento.SelectedIndex}] no es correcto"
            End Select

            'Si llego aquí está todo bien....
            Return resultado

        Catch ex As Exception
            ' Every failure is rethrown as a new Exception whose message is a report. The report
            ' says which arguments were Nothing and whether SelectedIndex is within -1..4. The
            ' original exception is kept as InnerException.
            Using sw As New StringWriter(CultureInfo.CurrentCulture)
                sw.WriteLine()
                sw.WriteLine("----")
                sw.WriteLine("{0,-16} [{1}]", "Fecha local ", DateTime.Now.ToString("F", CultureInfo.CurrentCulture))
                sw.WriteLine("ERROR {0} > {1} > {2}", MethodBase.GetCurrentMethod().Module.Name, MethodBase.GetCurrentMethod.DeclaringType.Name, MethodBase.GetCurrentMethod.Name)
                sw.WriteLine("Esta función de esta clase monta un nombre de fichero en un ListBox:")

                sw.WriteLine("Recibe por parámetro")
                sw.Write("{0,-35}", "Un valor IComboBoxMemento .......")
                If paramInterfaceComboBoxComponerNombreMemento Is Nothing Then
                    sw.WriteLine("Error Tiene un valor NULL")
                Else
                    sw.WriteLine("Valor OK")
                    sw.WriteLine($"El valor de [SelecteIndex] = [{paramInterfaceComboBoxComponerNombreMemento.SelectedIndex}] tiene que estar comprendido entre -1 y 4")
                    If paramInterfaceComboBoxComponerNombreMemento.SelectedIndex > 4 OrElse paramInterfaceComboBoxComponerNombreMemento.SelectedIndex < -1 Then
                        sw.WriteLine("Error Tiene un valor fuera de rango")
                    Else
                        sw.WriteLine("Valor OK")
                    End If

                    sw.WriteLine(" Toma el  valor = -1 si borro el texto y se queda vacío")
                    sw.WriteLine(" Toma el  Valor =  0 => Cd. sel. usuario")
                    sw.WriteLine(" Toma el  Valor =  1 => Número de secuencia")
                    sw.WriteLine(" Toma el  Valor =  2 => Fecha/hora de toma")
                    sw.WriteLine(" Toma el  Valor =  3 => Nombre de archivo original")
                    sw.WriteLine(" Toma el  Valor =  4 => Fecha/hora actual")
                End If

                sw.Write("{0,-35}", "Un valor AjustesDeFormatoMemento.")
                If paramMementoAjustesDeFormato Is Nothing Then
                    sw.WriteLine("Error Tiene un valor NULL")
                Else
                    sw.WriteLine("Valor OK")
                End If

                sw.Write("{0,-35}", "Un valor FormatoFechaHoraMemento.")
                If paramMementoFormatoFechaHora Is Nothing Then
                    sw.WriteLine("Error Tiene un valor NULL")
                Else
                    sw.WriteLine("Valor OK")
                End If

                sw.Write("{0,-35}", "Un valor paramObjetoUnaImagen....")
                If paramObjetoUnaImagen Is Nothing Then
                    sw.WriteLine("Error Tiene un valor NULL")
                Else
                    sw.WriteLine("Valor OK")
                End If


                sw.WriteLine("----")
                sw.WriteLine("PROBLEMAS")
                sw.WriteLine("Datos del error")
                sw.WriteLine("Mensaje de error del sistema:")
                If ex Is Nothing Then
                    sw.WriteLine("Problema, el valor de la excepción recibida es Null")
                Else
                    If ex.GetType Is Nothing Then
                        sw.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
                    Else
                        sw.WriteLine($"GetType: [{ex.GetType()}]")
                    End If
                    sw.WriteLine($"Message: [{ex.Message}]")
                End If


                sw.WriteLine()
                sw.WriteLine("/ Eof")
                sw.Flush()

                Throw New Exception(sw.ToString, ex)
            End Using
        End Try
    End Function

    Private Sub AuxiliarSumarUnoAlNumeroDeSecuencia()
        'ALAMBIO SI TXTINTERVALO.TEXT ESTA VACIO O VALE 0 PONER txtINTERVALO.text en 1
        '-------------------------------------------------------------------------------
        'ALAMBIO SI TXTINTERVALO.TEXT DEVUELVE  0 PONER txtINTERVALO.text en 1
        '-------------------------------------------------------------------------------
        'Nps caemos en cuenta, sumamos lo que haya en el intervalo de números de secuencia y no el 1 a pelo
        'Control para que si el usuario pone cualquier basura no pete esto
        Try

            ' Padding width comes from the current text length. "0099" plus 1 gives "0100", and
            ' "0099" plus 5 gives "0104". "999" plus 1 gives "1000" because the loop only pads and
            ' never truncates.
            Dim cadenaLenght As Integer = MementoAjustesDeFormato.NumeroDeSecuencia.Trim.Length
            ' Empty or non-numeric text makes Integer.Parse throw, and the exception propagates to
            ' the caller. At that point the new name has already been assigned.
            Dim num As Integer = Integer.Parse(MementoAjustesDeFormato.NumeroDeSecuencia)
            Dim intervalo As Integer = Integer.Parse(MementoAjustesDeFormato.NumeroIntervalo)

            ' An interval of zero or below is treated as 1, so the sequence always moves forward.
            ' For example, 0 and -3 both become 1.
            If intervalo < 1 Then intervalo = 1


            num = num + intervalo

            Dim cadenaNum As String = String.Format("{0}", num)
            While cadenaNum.Length < cadenaLenght
                cadenaNum = String.Concat("0", cadenaNum)
            End While

            MementoAjustesDeFormato.NumeroDeSecuencia = cadenaNum
        Catch ex As Exception
            '----------------
            'Errores posibles
            '----------------
            '1-Debería ser un numberInteger. Controlado en XAML pero necesito soporte si meten caracteres
            '2-lenght no inicializado texto o 0

            Throw

        End Try

    End Sub


    'Válido para formato fecha "aaaa_MM_dd" to "yyyy_MM_dd"
    Private Shared Function AuxiliarFormatoParaCadenaFechaStringFormat(paramFormatoFecha As String) As String
        '---dddd_MMMM_yyyy--- (formato  en inglés)
        '---ddd_MMM_yyyy--- (formato  en inglés)(Viene ddd_MMM_yyyy)
        '---dd-MM-yyyy---
        '---dd_MM_yyyy---(formato en español)

        Dim resultado As String = paramFormatoFecha
        ' When there is no format text, this default gives "yyyy_MM_dd".
        If resultado Is Nothing Then resultado = "aaaa_MM_dd"

        '[aaaa_MM_dd HH:mm:ss]
        resultado = resultado.Replace("a"c, "y"c)

        Return resultado
    End Function

#End Region

End Class
