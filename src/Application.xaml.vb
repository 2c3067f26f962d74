Imports Dll_Wpf_UC_Libreria_2020.Util.Log

Class Application

    ''' <summary>
    ''' Appends an error entry, with its source when given, to the program's log.
    ''' </summary>
    Public Sub WriteEntryError(mensaje As String, Optional origen As String = Nothing)
        Dim log As New LogSencillo2020(IO.Path.GetFileNameWithoutExtension(Reflection.MethodBase.GetCurrentMethod().Module.Name))
        log.WriteEntryError(mensaje, origen)
        log.Close()
    End Sub

End Class
