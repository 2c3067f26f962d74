' Reads and writes the state of two combo boxes, labelled Uno and Dos, as eight values stored
' under the memento key, converting between a FormatoFechaMemento and an IniFile. Both methods
' derive the INI name from this module's file name, so every memento handled here goes to the same
' file. Reading and writing use the same eight value names, so a name changed in one method must
' be changed in the other. Any failure is written to the error log as a formatted report and
' rethrown as a plain Exception carrying that report, with the original kept as InnerException.
Imports Dll_Wpf_UC_Libreria_2020.Util.Ini
Imports System.Globalization
Imports System.IO

Public Class FormatoFechaCaretaker
    Public Sub New()
    End Sub

    ''' Del archivo ini, recupera los datos de la clave indicada y almacena en este objeto memento
    Public Function LeerDatosDeIni(ByVal paramClaveMemento As String) As FormatoFechaMemento
        Try
            ' Module.Name is the module's file name, so a module Lib.dll gives the INI name Lib;
            ' where that file lives is decided by IniFile.
            Dim strNombreArchivoIni As String = System.IO.Path.GetFileNameWithoutExtension(System.Reflection.MethodBase.GetCurrentMethod().Module.Name)
            Dim strClaveMemento As String = paramClaveMemento

            ' The key is copied into the result so a later GuardarDatosEnIni writes back under the
            ' same key.
            Dim objMementoModel As New FormatoFechaMemento With {
                .ClaveMemento = strClaveMemento
            }

            Using oIniFile As New IniFile(strNombreArchivoIni)

                ' Missing values fall back to defaults: both combos editable and not read-only,
                ' Uno at index 0, Dos at index 9, and empty texts.
                objMementoModel.UnoIsEditable = oIniFile.GetBoolean(strClaveMemento, "UnoIsEditable", True)

                objMementoModel.UnoIsReadOnly = oIniFile.GetBoolean(strClaveMemento, "UnoIsReadOnly", False)

                objMementoModel.UnoSelectedIndex = oIniFile.GetInt32(strClaveMemento, "UnoSelectedIndex", 0)

                ' The property UnoTextoSelectedItem is stored under the name UnoSelectedItem, and
                ' GuardarDatosEnIni writes the same name.
                objMementoModel.UnoTextoSelectedItem = oIniFile.GetString(strClaveMemento, "UnoSelectedItem", String.Empty)

                objMementoModel.DosIsEditable = oIniFile.GetBoolean(strClaveMemento, "DosIsEditable", True)

                objMementoModel.DosIsReadOnly = oIniFile.GetBoolean(strClaveMemento, "DosIsReadOnly", False)

                objMementoModel.DosSelectedIndex = oIniFile.GetInt32(strClaveMemento, "DosSelectedIndex", 9)

                objMementoModel.DosTextoSelectedItem = oIniFile.GetString(strClaveMemento, "DosSelectedItem", String.Empty)
            End Using
            Return objMementoModel
        Catch ex As Exception

            Dim strMensaje As String
            ' Builds a multi-line report: a separator, local time in the culture's full date and
            ' time pattern, module > class > method, a description of the failed read, the
            ' exception type and message, and an end marker.
            Using oStringWriter As New System.IO.StringWriter(CultureInfo.CurrentCulture)
                oStringWriter.WriteLine("----")
                oStringWriter.WriteLine("{0,-16} [{1}]", "Fecha local ", DateTime.Now.ToString("F", CultureInfo.CurrentCulture))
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
                strMensaje = oStringWriter.ToString()
            End Using
            ' The report is logged before rethrowing, so a log entry exists even if the caller
            ' swallows the new exception.
            My.Application.WriteEntryError(strMensaje, System.Reflection.MethodBase.GetCurrentMethod().Module.Name)
            ' Callers catching a specific type such as IOException will not match here; the
            ' original is only reachable as InnerException.
            Throw New Exception(strMensaje, ex)
        End Try
    End Function

    ''' <summary>
    ''' Writes the eight values of paramMemento under its ClaveMemento; a null memento fails on the
    ''' first access inside the Try and is reported and rethrown like any other error.
    ''' </summary>
    Public Sub GuardarDatosEnIni(ByVal paramMemento As FormatoFechaMemento)
        Try
            Dim strNombreArchivoIni As String = System.IO.Path.GetFileNameWithoutExtension(System.Reflection.MethodBase.GetCurrentMethod().Module.Name)
            ' The key comes from the memento itself, so it must already be set, as LeerDatosDeIni
            ' does for the mementos it returns.
            Dim strClaveMemento As String = paramMemento.ClaveMemento

            Using oIniFile As New IniFile(strNombreArchivoIni)
                oIniFile.WriteValue(strClaveMemento, "UnoIsEditable", paramMemento.UnoIsEditable)

                oIniFile.WriteValue(strClaveMemento, "UnoIsReadOnly", paramMemento.UnoIsReadOnly)

                oIniFile.WriteValue(strClaveMemento, "UnoSelectedIndex", paramMemento.UnoSelectedIndex)

                oIniFile.WriteValue(strClaveMemento, "UnoSelectedItem", paramMemento.UnoTextoSelectedItem)

                oIniFile.WriteValue(strClaveMemento, "DosIsEditable", paramMemento.DosIsEditable)

                oIniFile.WriteValue(strClaveMemento, "DosIsReadOnly", paramMemento.DosIsReadOnly)

                oIniFile.WriteValue(strClaveMemento, "DosSelectedIndex", paramMemento.DosSelectedIndex)

                oIniFile.WriteValue(strClaveMemento, "DosSelectedItem", paramMemento.DosTextoSelectedItem)

                ' Flushing inside the Try means a failure to write the file is caught and reported
                ' by the handler below.
                oIniFile.Flush()
            End Using
        Catch ex As Exception
            Dim strMensaje As String
            ' The same report as in LeerDatosDeIni, worded for a failed write.
            Using oStringWriter As New System.IO.StringWriter(CultureInfo.CurrentCulture)
                oStringWriter.WriteLine("----")
                oStringWriter.WriteLine("{0,-16} [{1}]", "Fecha local ", DateTime.Now.ToString("F", CultureInfo.CurrentCulture))
                oStringWriter.WriteLine("ERROR {0} > {1} > {2}", System.Reflection.MethodBase.GetCurrentMethod().Module.Name, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name, System.Reflection.MethodBase.GetCurrentMethod().Name)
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

            My.Application.WriteEntryError(strMensaje, System.Reflection.MethodBase.GetCurrentMethod().Module.Name)
            Throw New Exception(strMensaje, ex)
        End Try
    End Sub

End Class
