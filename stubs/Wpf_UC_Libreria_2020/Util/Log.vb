' Replacement of the author's library (Wpf_UC_Libreria_2020), written from the calls in src/: plain text logs.
Imports System.IO
Imports System.Text

Namespace Util.Log

    Public Enum MyEventLogEntryType
        [Error]
        Warning
        Information
        Success
    End Enum

    Public Interface ILogSencillo2020
        Sub WriteEntry(mensaje As String)
        Sub WriteEntry(formato As String, ParamArray args() As Object)
        Sub WriteEntry(tipo As MyEventLogEntryType, mensaje As String)
        Sub WriteEntryWarning(mensaje As String)
        Sub WriteEntryError(mensaje As String, Optional origen As String = Nothing)
        Sub Close()
    End Interface

    ''' <summary>
    ''' Appends dated lines to a log file: the given file, or "name.log" beside the program when
    ''' only a routine name is given. The file is opened for each line, so nothing stays locked.
    ''' </summary>
    Public Class LogSencillo2020
        Implements ILogSencillo2020

        Private ReadOnly FicheroLog As FileInfo
        ' Tasks of the program may write to the same file at once: one line at a time.
        Private Shared ReadOnly Escritura As New Object

        Public Sub New(nombreRutina As String)
            Me.New(New FileInfo(Path.Combine(AppContext.BaseDirectory, nombreRutina & ".log")))
        End Sub

        Public Sub New(ficheroLog As FileInfo)
            Me.FicheroLog = ficheroLog
        End Sub

        Public Sub WriteEntry(mensaje As String) Implements ILogSencillo2020.WriteEntry
            SyncLock Escritura
                File.AppendAllText(FicheroLog.FullName, $"{Date.Now:yyyy-MM-dd HH:mm:ss} {mensaje}{Environment.NewLine}", Encoding.UTF8)
            End SyncLock
        End Sub

        Public Sub WriteEntry(formato As String, ParamArray args() As Object) Implements ILogSencillo2020.WriteEntry
            WriteEntry(String.Format(formato, args))
        End Sub

        Public Sub WriteEntry(tipo As MyEventLogEntryType, mensaje As String) Implements ILogSencillo2020.WriteEntry
            WriteEntry($"[{tipo}] {mensaje}")
        End Sub

        Public Sub WriteEntryWarning(mensaje As String) Implements ILogSencillo2020.WriteEntryWarning
            WriteEntry(MyEventLogEntryType.Warning, mensaje)
        End Sub

        Public Sub WriteEntryError(mensaje As String, Optional origen As String = Nothing) Implements ILogSencillo2020.WriteEntryError
            WriteEntry(MyEventLogEntryType.Error, If(origen Is Nothing, mensaje, $"{mensaje} ({origen})"))
        End Sub

        Public Sub Close() Implements ILogSencillo2020.Close
        End Sub
    End Class

    ''' <summary>A log that writes nothing.</summary>
    Public Class LogSencillo2020Null
        Implements ILogSencillo2020

        Public Sub WriteEntry(mensaje As String) Implements ILogSencillo2020.WriteEntry
        End Sub

        Public Sub WriteEntry(formato As String, ParamArray args() As Object) Implements ILogSencillo2020.WriteEntry
        End Sub

        Public Sub WriteEntry(tipo As MyEventLogEntryType, mensaje As String) Implements ILogSencillo2020.WriteEntry
        End Sub

        Public Sub WriteEntryWarning(mensaje As String) Implements ILogSencillo2020.WriteEntryWarning
        End Sub

        Public Sub WriteEntryError(mensaje As String, Optional origen As String = Nothing) Implements ILogSencillo2020.WriteEntryError
        End Sub

        Public Sub Close() Implements ILogSencillo2020.Close
        End Sub
    End Class

End Namespace
