' Replacement of the author's library (Wpf_UC_Libreria_2020), written from the calls in src/: validation, launchers, dates, enums.
Imports System.Globalization
Imports System.IO

Namespace Util.Net.ValidationRule

    ''' <summary>Valid when the value is a file (FileInfo or path) whose extension is an image type, RAW ones included.</summary>
    Public Class MimeTypeEsImagenValidationRule
        Inherits System.Windows.Controls.ValidationRule
        Implements IDisposable

        Private Shared ReadOnly Extensiones As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase) From {
            ".jpg", ".jpeg", ".jpe", ".png", ".bmp", ".gif", ".tif", ".tiff", ".ico", ".wdp", ".jxr", ".heic", ".webp",
            ".raw", ".cr2", ".cr3", ".crw", ".nef", ".nrw", ".arw", ".srf", ".sr2", ".orf", ".rw2", ".raf", ".dng", ".pef"}

        Public Overloads Function Validate(value As Object) As System.Windows.Controls.ValidationResult
            Return Validate(value, CultureInfo.CurrentCulture)
        End Function

        Public Overrides Function Validate(value As Object, cultureInfo As CultureInfo) As System.Windows.Controls.ValidationResult
            Dim extension = If(TypeOf value Is FileInfo, DirectCast(value, FileInfo).Extension, Path.GetExtension(CStr(value)))
            If Extensiones.Contains(If(extension, String.Empty)) Then
                Return New System.Windows.Controls.ValidationResult(True, $"Imagen: {value}")
            End If
            Return New System.Windows.Controls.ValidationResult(False, $"No es una imagen: {value}")
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

End Namespace

Namespace Util.Lanzar

    ''' <summary>Opens a file or URL with the program the system gives it.</summary>
    Public Class LanzarLinkProcessStartCqs
        Implements IDisposable

        Private ReadOnly link As String

        Public Sub New(link As String)
            Me.link = link
        End Sub

        Public Sub Execute()
            Shell.Abrir(link)
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    ''' <summary>Hands programs, documents and URLs to the shell.</summary>
    Friend Module Shell
        ''' <summary>Starts a program or opens a document through the shell; tells the user when it can't.</summary>
        Friend Sub Abrir(programa As String, Optional argumentos As String = "")
            Try
                Process.Start(New ProcessStartInfo(programa, argumentos) With {.UseShellExecute = True})
            Catch ex As Exception When TypeOf ex Is ComponentModel.Win32Exception OrElse TypeOf ex Is InvalidOperationException
                MessageBox.Show($"No se ha podido abrir [{programa}]{Environment.NewLine}{ex.Message}", "Abrir", MessageBoxButton.OK, MessageBoxImage.Warning)
            End Try
        End Sub
    End Module

    Public NotInheritable Class WpfLanzarNotepad
        ''' <summary>Writes the text to a temporary file and opens it in Notepad.</summary>
        Public Shared Sub MostarTextoToNotePad(texto As String)
            Dim fichero = Path.Combine(Path.GetTempPath(), $"Mensaje_{Date.Now:yyyyMMdd_HHmmss_fff}.txt")
            File.WriteAllText(fichero, texto)
            Process.Start("notepad.exe", fichero)
        End Sub
    End Class

End Namespace

Namespace Util.Menus

    ''' <summary>The Herramientas menu: system programs and the program's own settings file.</summary>
    Public NotInheritable Class WpfMenuMisHerramientas
        Public Shared Sub AccionMenuHerramientasCalculadora()
            Lanzar.Shell.Abrir("calc.exe")
        End Sub

        Public Shared Sub AccionMenuHerramientasBlokDeNotas()
            Lanzar.Shell.Abrir("notepad.exe")
        End Sub

        ''' <summary>Starts the program the system registers for web pages, with no page.</summary>
        Public Shared Sub AccionMenuHerramientasNavegador()
            Dim orden = CStr(Microsoft.Win32.Registry.GetValue("HKEY_CLASSES_ROOT\http\shell\open\command", String.Empty, String.Empty))
            Lanzar.Shell.Abrir(If(orden.StartsWith(""""), orden.Split(""""c)(1), orden.Split(" "c)(0)))
        End Sub

        ''' <summary>Opens the program's INI file, where its settings live, in Notepad.</summary>
        Public Shared Sub AccionMenuHerramientasOpciones()
            Dim nombre = Reflection.Assembly.GetEntryAssembly().GetName().Name
            Lanzar.Shell.Abrir("notepad.exe", New Ini.IniFile(nombre).RutaFichero)
        End Sub

    End Class

End Namespace

Namespace Util.Fechas

    Public Class Iso8601FechasMasHorasCompleta
        ''' <summary>Local date and time in ISO 8601 extended form, as 2021-07-13T11:45:02.</summary>
        Public Function FechaCompletaLocalFormatoExtendido(fecha As Date) As String
            Return fecha.ToString("yyyy-MM-ddTHH:mm:ss", CultureInfo.InvariantCulture)
        End Function
    End Class

End Namespace

Namespace Util.Enumeraciones

    ''' <summary>Thrown by a Select Case that meets an enum value it does not handle.</summary>
    Public Class EnumeracionElseException2020
        Inherits Exception

        Public Sub New(valorEnumeracion As [Enum])
            MyBase.New($"Valor de enumeración no contemplado: {valorEnumeracion} ({valorEnumeracion?.GetType().Name})")
        End Sub
    End Class

End Namespace
