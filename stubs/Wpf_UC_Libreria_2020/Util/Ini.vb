' Replacement of the author's library (Wpf_UC_Libreria_2020), written from the calls in src/: INI settings file.
Imports System.Globalization
Imports System.IO
Imports System.Text

Namespace Util.Ini

    ''' <summary>
    ''' INI file beside the program, named as the caller names it plus ".ini", UTF-8. It is read
    ''' whole when opened and written by Flush (or Dispose after a change), so it is never held open.
    ''' A missing file, section or key, or a value that does not parse, gives the caller's default.
    ''' </summary>
    Public Class IniFile
        Implements IDisposable

        Private ReadOnly secciones As New List(Of KeyValuePair(Of String, List(Of String())))
        Private cambiado As Boolean

        Public ReadOnly Property RutaFichero As String

        Public Sub New(nombreFichero As String)
            RutaFichero = Path.Combine(AppContext.BaseDirectory, nombreFichero & ".ini")
            If Not File.Exists(RutaFichero) Then Return
            Dim claves As List(Of String()) = Nothing
            For Each linea In File.ReadAllLines(RutaFichero, Encoding.UTF8)
                Dim texto = linea.Trim()
                If texto.StartsWith("[") AndAlso texto.EndsWith("]") Then
                    claves = Seccion(texto.Substring(1, texto.Length - 2), True)
                ElseIf claves IsNot Nothing AndAlso texto.Contains("="c) AndAlso Not texto.StartsWith(";") Then
                    Dim i = texto.IndexOf("="c)
                    claves.Add({texto.Substring(0, i).Trim(), texto.Substring(i + 1).Trim()})
                End If
            Next
        End Sub

        Private Function Seccion(nombre As String, crear As Boolean) As List(Of String())
            For Each par In secciones
                If String.Equals(par.Key, nombre, StringComparison.OrdinalIgnoreCase) Then Return par.Value
            Next
            If Not crear Then Return Nothing
            Dim nueva As New List(Of String())
            secciones.Add(New KeyValuePair(Of String, List(Of String()))(nombre, nueva))
            Return nueva
        End Function

        Private Function Buscar(seccion As String, clave As String) As String()
            Dim claves = Me.Seccion(seccion, False)
            If claves Is Nothing Then Return Nothing
            Return claves.Find(Function(c) String.Equals(c(0), clave, StringComparison.OrdinalIgnoreCase))
        End Function

        Public Function GetString(seccion As String, clave As String, porDefecto As String) As String
            Dim par = Buscar(seccion, clave)
            Return If(par Is Nothing, porDefecto, par(1))
        End Function

        Public Function GetBoolean(seccion As String, clave As String, porDefecto As Boolean) As Boolean
            Dim valor As Boolean
            Return If(Boolean.TryParse(GetString(seccion, clave, Nothing), valor), valor, porDefecto)
        End Function

        Public Function GetInt32(seccion As String, clave As String, porDefecto As Integer) As Integer
            Dim valor As Integer
            Return If(Integer.TryParse(GetString(seccion, clave, Nothing), NumberStyles.Integer, CultureInfo.InvariantCulture, valor), valor, porDefecto)
        End Function

        Public Function GetDouble(seccion As String, clave As String, porDefecto As Double) As Double
            Dim valor As Double
            Return If(Double.TryParse(GetString(seccion, clave, Nothing), NumberStyles.Float, CultureInfo.InvariantCulture, valor), valor, porDefecto)
        End Function

        Public Sub WriteValue(seccion As String, clave As String, valor As String)
            Dim par = Buscar(seccion, clave)
            If par Is Nothing Then
                Me.Seccion(seccion, True).Add({clave, valor})
            Else
                par(1) = valor
            End If
            cambiado = True
        End Sub

        Public Sub WriteValue(seccion As String, clave As String, valor As Boolean)
            WriteValue(seccion, clave, valor.ToString())
        End Sub

        Public Sub WriteValue(seccion As String, clave As String, valor As Integer)
            WriteValue(seccion, clave, valor.ToString(CultureInfo.InvariantCulture))
        End Sub

        Public Sub WriteValue(seccion As String, clave As String, valor As Double)
            WriteValue(seccion, clave, valor.ToString("R", CultureInfo.InvariantCulture))
        End Sub

        Public Sub Flush()
            Dim texto As New StringBuilder()
            For Each par In secciones
                texto.AppendLine("[" & par.Key & "]")
                For Each c In par.Value
                    texto.AppendLine(c(0) & "=" & c(1))
                Next
                texto.AppendLine()
            Next
            File.WriteAllText(RutaFichero, texto.ToString(), New UTF8Encoding(True))
            cambiado = False
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            If cambiado Then Flush()
        End Sub
    End Class

End Namespace
