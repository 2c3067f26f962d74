''' <summary>
''' Reformats an EXIF date-time text of the form yyyy:MM:dd HH:mm:ss into yyyy/MM/dd HH:mm:ss.
''' ToString cuts the text at the first space, swaps the date's colons for slashes and rejoins it
''' with the time. It then parses the result and prints it with zero-padded fields. A blank input,
''' or one without a space, yields an empty string, and text the parser rejects throws.
''' </summary>
Public Class ValorExifStringFecha

    ''' <summary>
    ''' '2016:05:05 17:04:26' Extraído del EXIF, por ello el primer elemento se llama cadenaFechaExif.
    ''' </summary>
    Private _cadenaFechaExif As String
    Public Sub New(ByVal cadenaFechaExif As String)
        _cadenaFechaExif = cadenaFechaExif
    End Sub
    Public Overrides Function ToString() As String

        Dim cadenaRetorno As String = String.Empty
        Try
            If Not String.IsNullOrWhiteSpace(_cadenaFechaExif) Then

                ' Only the first space splits the text, so everything after it, including further
                ' spaces, is kept as the time.
                Dim indexOf_Espacio As Integer = _cadenaFechaExif.IndexOf(Chr(32))
                If indexOf_Espacio > -1 Then
                    ' The time part keeps its leading space, so the rejoined text already has its
                    ' separator.
                    Dim strFechaExif As String = _cadenaFechaExif.Substring(0, indexOf_Espacio)
                    'Formatear
                    strFechaExif = strFechaExif.Replace(":"c, "/"c)
                    'Hora
                    Dim strHora As String = _cadenaFechaExif.Substring(indexOf_Espacio, _cadenaFechaExif.Length - indexOf_Espacio)
                    'Juntar fecha y hora
                    Dim strFechaHoraJunta As String = strFechaExif & strHora
                    'Accedemos a las Propiedades disponibles del objeto DateTime
                    Dim fechaHora As DateTime = DateTime.Parse(strFechaHoraJunta)

                    ' The slashes and colons here are literal text of the composite format, so the
                    ' output separators do not change with culture.
                    cadenaRetorno = String.Format(
                            Globalization.CultureInfo.CurrentCulture, "{0:0000}/{1:00}/{2:00} {3:00}:{4:00}:{5:00}",
                            fechaHora.Year,
                            fechaHora.Month,
                            fechaHora.Day,
                            fechaHora.Hour,
                            fechaHora.Minute,
                            fechaHora.Second)
                End If
            End If
        Catch ex As Exception
            Throw
        End Try
        Return cadenaRetorno
    End Function

End Class
