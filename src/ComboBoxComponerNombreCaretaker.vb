' Reads and writes a ComboBoxMemento in an INI file, one section per ClaveMemento, through the
' imported IniFile type. The file name is the current module's name without its extension, so
' every memento stored here goes to the same file and is told apart only by section. Both methods
' share one failure path. They compose a multi-line report with local time, module, type and
' method names and the caught exception's type and message. They pass it to
' My.Application.WriteEntryError and then throw a new Exception carrying that text, with the
' original as inner exception.
Imports System.Globalization
Imports Dll_Wpf_UC_Libreria_2020.Util.Ini

Public Class ComboBoxComponerNombreCaretaker

    ''' <summary>
    ''' Returns a new memento whose ClaveMemento is the requested key. Keys missing from the section
    ''' fall back to IsEditable True, IsReadOnly False, SelectedIndex 0 and empty text. These
    ''' defaults differ from a fresh ComboBoxMemento, whose IsEditable is False.
    ''' </summary>
    Public Function LeerDatosDeIni(ByVal paramClaveMemento As String) As ComboBoxMemento
        Try
            ' Module.Name is the file name of the module holding this code, so a library X.dll
            ' gives the INI name X.
            Dim nombreFicheroIni As String = System.IO.Path.GetFileNameWithoutExtension(System.Reflection.MethodBase.GetCurrentMethod().Module.Name)
            Dim strClaveMemento As String = paramClaveMemento
            Dim comboBoxComponerNombreBaseVO As New ComboBoxMemento

            comboBoxComponerNombreBaseVO.ClaveMemento = strClaveMemento

            Using iniFile = New IniFile(nombreFicheroIni)
                comboBoxComponerNombreBaseVO.IsEditable = (iniFile.GetBoolean(strClaveMemento, "IsEditable", True))
                comboBoxComponerNombreBaseVO.IsReadOnly = (iniFile.GetBoolean(strClaveMemento, "IsReadOnly", False))
                ' The stored index is not range-checked here; the combo that applies it decides
                ' what an out-of-range value does.
                comboBoxComponerNombreBaseVO.SelectedIndex = iniFile.GetInt32(strClaveMemento, "SelectedIndex", 0)
                ' The text is stored under the key SelectedItem, not TextoSelectedItem, so both
                ' methods must keep using that key name.
                comboBoxComponerNombreBaseVO.TextoSelectedItem = (iniFile.GetString(strClaveMemento, "SelectedItem", String.Empty))
            End Using

            Return comboBoxComponerNombreBaseVO
        Catch ex As Exception

            Dim msgError As String = String.Empty
            Using swMensaje As New System.IO.StringWriter(CultureInfo.CurrentCulture)
                swMensaje.WriteLine("----")
                swMensaje.WriteLine("{0,-16} [{1}]", "Fecha local ", Date.Now.ToString("F", CultureInfo.CurrentCulture))
                swMensaje.WriteLine("ERROR {0} > {1} > {2}",
                                    System.Reflection.MethodBase.GetCurrentMethod().Module.Name,
                                    System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name,
                                    System.Reflection.MethodBase.GetCurrentMethod().Name)
                swMensaje.WriteLine("Problema en la LECTURA de los datos guardados en INI.")
                swMensaje.WriteLine("El nombre de la clase: [{0}]", System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name)
                swMensaje.WriteLine("es un combo personalizado que necesita guardar y recuperar el estos que tenia al cerrar la ventana que lo contiene")
                swMensaje.WriteLine("Error no previsto.")
                swMensaje.WriteLine("Mensaje de error del sistema:")
                If ex Is Nothing Then
                    swMensaje.WriteLine("Problema, el valor de la excepción recibida es Null")
                Else
                    If ex.GetType() Is Nothing Then
                        swMensaje.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
                    Else
                        swMensaje.WriteLine("GetType: [{0}]", ex.GetType().ToString())
                    End If
                    swMensaje.WriteLine("Message: [{0}]", ex.Message)
                End If
                swMensaje.WriteLine("/ Eof")     'Marca final de texto
                swMensaje.Flush()
                msgError = swMensaje.ToString()
            End Using

            My.Application.WriteEntryError(msgError, "D:\NET\Definitivos2024\H_Fotos\H_FotosRenameImagenes2021-2024\03_Vistas_Layer\03_10_UC_ControlesUsuario_Locales\ComboBoxComponerNombre\ComboBoxComponerNombreCaretaker.vb")

            Throw New Exception(msgError, ex)

        End Try
    End Function
    ''' <summary>
    ''' The section comes from the memento itself, so the memento must carry the same key that
    ''' LeerDatosDeIni is later asked for.
    ''' </summary>
    Public Sub GuardarDatosEnIni(ByVal paramComboBoxComponerNombreBaseVO As ComboBoxMemento)

        Try
            Dim nombreFicheroIni As String = System.IO.Path.GetFileNameWithoutExtension(System.Reflection.MethodBase.GetCurrentMethod().Module.Name)
            Dim strClaveMemento As String = paramComboBoxComponerNombreBaseVO.ClaveMemento

            Using iniFile As IniFile = New IniFile(nombreFicheroIni)
                iniFile.WriteValue(strClaveMemento, "IsEditable", paramComboBoxComponerNombreBaseVO.IsEditable)
                iniFile.WriteValue(strClaveMemento, "IsReadOnly", paramComboBoxComponerNombreBaseVO.IsReadOnly)
                iniFile.WriteValue(strClaveMemento, "SelectedIndex", paramComboBoxComponerNombreBaseVO.SelectedIndex)
                iniFile.WriteValue(strClaveMemento, "SelectedItem", paramComboBoxComponerNombreBaseVO.TextoSelectedItem)

                iniFile.Flush()     'Necesario forzarlo
            End Using
        Catch ex As Exception

            ' This builds the same report as the read path and differs only in the line naming the
            ' write operation.
            Dim msgError As String = String.Empty
            Using swMensaje As New System.IO.StringWriter(CultureInfo.CurrentCulture)
                swMensaje.WriteLine("----")
                swMensaje.WriteLine("{0,-16} [{1}]", "Fecha local ", Date.Now.ToString("F", CultureInfo.CurrentCulture))
                swMensaje.WriteLine("ERROR {0} > {1} > {2}",
                        System.Reflection.MethodBase.GetCurrentMethod().Module.Name,
                        System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name,
                        System.Reflection.MethodBase.GetCurrentMethod().Name)
                swMensaje.WriteLine("Problema en la GRABACION de los datos guardados en INI.")
                swMensaje.WriteLine("El nombre de la clase: [{0}]", System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name)
                swMensaje.WriteLine("es un combo personalizado que necesita guardar y recuperar el estos que tenia al cerrar la ventana que lo contiene")
                swMensaje.WriteLine("Error no previsto.")
                swMensaje.WriteLine("Mensaje de error del sistema:")
                If ex Is Nothing Then
                    swMensaje.WriteLine("Problema, el valor de la excepción recibida es Null")
                Else
                    If ex.GetType() Is Nothing Then
                        swMensaje.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
                    Else
                        swMensaje.WriteLine("GetType: [{0}]", ex.GetType().ToString())
                    End If
                    swMensaje.WriteLine("Message: [{0}]", ex.Message)
                End If
                swMensaje.WriteLine("/ Eof")     'Marca final de texto
                swMensaje.Flush()
                msgError = swMensaje.ToString()
            End Using

            My.Application.WriteEntryError(msgError, "D:\NET\Definitivos2024\H_Fotos\H_FotosRenameImagenes2021-2024\03_Vistas_Layer\03_10_UC_ControlesUsuario_Locales\ComboBoxComponerNombre\ComboBoxComponerNombreCaretaker.vb")

            ' Because the error is rethrown, a save started from ZValueChanged propagates out of
            ' the UI event that caused it.
            Throw New Exception(msgError, ex)

        End Try
    End Sub
End Class
