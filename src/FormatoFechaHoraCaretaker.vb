Imports Dll_Wpf_UC_Libreria_2020.Util.Ini
Imports System.Globalization
Imports System.IO

''' <summary>
''' Same INI layout as FormatoFechaCaretaker, but for FormatoFechaHoraMemento. Key names and
''' defaults must stay in step with GuardarDatosEnIni.
''' </summary>
Public Class FormatoFechaHoraCaretaker
    ''' <summary>
    ''' Holds no state, so one instance can serve any number of keys, and reads and writes can come
    ''' from separate instances.
    ''' </summary>
    Public Sub New()
    End Sub
    ''' Del archivo ini, recupera los datos de la clave indicada y almacena en este objeto memento
    Public Function LeerDatosDeIni(ByVal paramClaveMemento As String) As FormatoFechaHoraMemento

        Try
            ' The file name comes from the running module, so every caller of this caretaker
            ' shares one INI file.
            Dim strNombreArchivoIni As String = System.IO.Path.GetFileNameWithoutExtension(System.Reflection.MethodBase.GetCurrentMethod().Module.Name)
            ' A Nothing key is not checked here and goes straight to IniFile as the section name.
            Dim strClaveMemento As String = paramClaveMemento

            ' ClaveMemento is set before any read, so the returned memento carries its own section
            ' name and can be passed unchanged to GuardarDatosEnIni.
            Dim objMementoModel As New FormatoFechaHoraMemento With {
                .ClaveMemento = strClaveMemento
            }

            ' The Using block disposes the IniFile even when a read throws, before control reaches
            ' the Catch.
            Using oIniFile As New IniFile(strNombreArchivoIni)

                ' Missing keys give editable True, read-only False and empty text. The index
                ' defaults to 0 for Uno and 9 for Dos.
                objMementoModel.UnoIsEditable = oIniFile.GetBoolean(strClaveMemento, "UnoIsEditable", True)

                objMementoModel.UnoIsReadOnly = oIniFile.GetBoolean(strClaveMemento, "UnoIsReadOnly", False)

                ' The Uno and Dos defaults differ: a missing index gives 0 for Uno but 9 for Dos,
                ' and GuardarDatosEnIni must write under the same key names for a saved 0 or 9 to
                ' be told apart from a default.
                objMementoModel.UnoSelectedIndex = oIniFile.GetInt32(strClaveMemento, "UnoSelectedIndex", 0)

                ' Stored under "UnoSelectedItem", not under the property name.
                objMementoModel.UnoTextoSelectedItem = oIniFile.GetString(strClaveMemento, "UnoSelectedItem", String.Empty)

                objMementoModel.DosIsEditable = oIniFile.GetBoolean(strClaveMemento, "DosIsEditable", True)

                objMementoModel.DosIsReadOnly = oIniFile.GetBoolean(strClaveMemento, "DosIsReadOnly", False)

                objMementoModel.DosSelectedIndex = oIniFile.GetInt32(strClaveMemento, "DosSelectedIndex", 9)

                ' Like Uno, the Dos text uses the key "DosSelectedItem" rather than the property
                ' name.
                objMementoModel.DosTextoSelectedItem = oIniFile.GetString(strClaveMemento, "DosSelectedItem", String.Empty)
            End Using
            ' The memento is returned only after all eight values are read and the file is
            ' disposed, so a caller never gets a partly filled object.
            Return objMementoModel
        Catch ex As Exception

            ' A read error never returns a default memento. It is logged and rethrown wrapped,
            ' with the cause kept as InnerException.
            Dim strMensaje As String
            ' The report is built in memory and turned into one string, so it can be both logged
            ' and used as the exception message.
            Using oStringWriter As New System.IO.StringWriter(CultureInfo.CurrentCulture)
                oStringWriter.WriteLine("----")
                ' The label is left-aligned in 16 characters: "Fecha local " has 12, so four
                ' spaces follow it. "F" gives the full date and long time in the current culture.
                oStringWriter.WriteLine("{0,-16} [{1}]", "Fecha local ", DateTime.Now.ToString("F", CultureInfo.CurrentCulture))
                ' Inside the Catch, GetCurrentMethod still names LeerDatosDeIni, giving a module >
                ' class > method path for the log.
                oStringWriter.WriteLine("ERROR {0} > {1} > {2}", System.Reflection.MethodBase.GetCurrentMethod().Module.Name, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name, System.Reflection.MethodBase.GetCurrentMethod().Name)
                oStringWriter.WriteLine("Problema en la LECTURA de los datos guardados en INI.")
                oStringWriter.WriteLine("El nombre de la clase: [{0}]", System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name)
                oStringWriter.WriteLine("es un combo personalizado que necesita guardar y recuperar el estos que tenia al cerrar la ventana que lo contiene")
                oStringWriter.WriteLine("Error no previsto.")
                oStringWriter.WriteLine("Mensaje de error del sistema:")
                If ex Is Nothing Then
                    oStringWriter.WriteLine("Problema, el valor de la excepción recibida es Null")
                Else
                    If ex.GetType() Is Nothing Then
                        oStringWriter.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
                    Else
                        oStringWriter.WriteLine("GetType: [{0}]", ex.GetType.ToString)
                    End If
                    oStringWriter.WriteLine("Message: [{0}]", ex.Message)
                End If
                oStringWriter.WriteLine("/ Eof")
                oStringWriter.Flush()
                ' ToString is read before the Using block ends, because the writer is disposed
                ' afterwards.
                strMensaje = oStringWriter.ToString()
            End Using
            ' The report is handed to WriteEntryError before the throw, so this step happens even
            ' if the caller later catches and ignores the exception.
            My.Application.WriteEntryError(strMensaje, "D:\NET\Definitivos2024\H_Fotos\H_FotosRenameImagenes2021-2024\03_Vistas_Layer\03_10_UC_ControlesUsuario_Locales\Uc_FormatoFechaHora\FormatoFechaHoraCaretaker.vb")
            ' Because a plain Exception is thrown, callers that catch specific types such as
            ' IOException will not match and must inspect InnerException.
            Throw New Exception(strMensaje, ex)
        End Try
    End Function

    ''' <summary>
    ''' ClaveMemento selects the section. A Nothing memento throws inside Try and goes through
    ''' the same report.
    ''' </summary>
    Public Sub GuardarDatosEnIni(ByVal paramMemento As FormatoFechaHoraMemento)
        Try
            ' The file name is worked out the same way as in LeerDatosDeIni. Both methods reach
            ' the same file only because they sit in the same module.
            Dim strNombreArchivoIni As String = System.IO.Path.GetFileNameWithoutExtension(System.Reflection.MethodBase.GetCurrentMethod().Module.Name)
            Dim strClaveMemento As String = paramMemento.ClaveMemento

            Using oIniFile As New IniFile(strNombreArchivoIni)
                ' Key names and section match LeerDatosDeIni one for one. The order of the writes
                ' does not matter to the reader.
                oIniFile.WriteValue(strClaveMemento, "UnoIsEditable", paramMemento.UnoIsEditable)

                oIniFile.WriteValue(strClaveMemento, "UnoIsReadOnly", paramMemento.UnoIsReadOnly)

                oIniFile.WriteValue(strClaveMemento, "UnoSelectedIndex", paramMemento.UnoSelectedIndex)

                ' The text goes under "UnoSelectedItem", the key LeerDatosDeIni reads back into
                ' UnoTextoSelectedItem.
                oIniFile.WriteValue(strClaveMemento, "UnoSelectedItem", paramMemento.UnoTextoSelectedItem)

                oIniFile.WriteValue(strClaveMemento, "DosIsEditable", paramMemento.DosIsEditable)

                oIniFile.WriteValue(strClaveMemento, "DosIsReadOnly", paramMemento.DosIsReadOnly)

                ' A Dos index saved as 9 reads back the same as a missing key, because 9 is also
                ' the reader's default.
                oIniFile.WriteValue(strClaveMemento, "DosSelectedIndex", paramMemento.DosSelectedIndex)

                oIniFile.WriteValue(strClaveMemento, "DosSelectedItem", paramMemento.DosTextoSelectedItem)

                ' One Flush after all eight writes, inside the Using block.
                oIniFile.Flush()
            End Using
        Catch ex As Exception
            ' The report matches the one in LeerDatosDeIni except for the operation line, so any
            ' change to the format has to be made in both places.
            Dim strMensaje As String
            Using oStringWriter As New System.IO.StringWriter(CultureInfo.CurrentCulture)
                oStringWriter.WriteLine("----")
                oStringWriter.WriteLine("{0,-16} [{1}]", "Fecha local ", DateTime.Now.ToString("F", CultureInfo.CurrentCulture))
                oStringWriter.WriteLine("ERROR {0} > {1} > {2}", System.Reflection.MethodBase.GetCurrentMethod().Module.Name, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name, System.Reflection.MethodBase.GetCurrentMethod().Name)
                ' "GRABACION" is the only text that tells a write failure apart from a read
                ' failure in the log.
                oStringWriter.WriteLine("Problema en la GRABACION de los datos guardados en INI.")
                oStringWriter.WriteLine("El nombre de la clase: [{0}]", System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name)
                oStringWriter.WriteLine("es un combo personalizado que necesita guardar y recuperar el estos que tenia al cerrar la ventana que lo contiene")
                oStringWriter.WriteLine("Error no previsto.")
                oStringWriter.WriteLine("Mensaje de error del sistema:")
                If ex Is Nothing Then
                    oStringWriter.WriteLine("Problema, el valor de la excepción recibida es Null")
                Else
                    If ex.GetType() Is Nothing Then
                        oStringWriter.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
                    Else
                        oStringWriter.WriteLine("GetType: [{0}]", ex.GetType.ToString)
                    End If
                    oStringWriter.WriteLine("Message: [{0}]", ex.Message)
                End If
                oStringWriter.WriteLine("/ Eof")
                oStringWriter.Flush()
                strMensaje = oStringWriter.ToString()
            End Using

            ' As on read, the report is handed to WriteEntryError before the wrapped exception is
            ' thrown.
            My.Application.WriteEntryError(strMensaje, "D:\NET\Definitivos2024\H_Fotos\H_FotosRenameImagenes2021-2024\03_Vistas_Layer\03_10_UC_ControlesUsuario_Locales\Uc_FormatoFechaHora\FormatoFechaHoraCaretaker.vb")
            ' The caller receives a new Exception whose message is the full report.
            Throw New Exception(strMensaje, ex)
        End Try
    End Sub

End Class
