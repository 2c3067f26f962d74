' Reads EXIF fields from an image's metadata through WPF's imaging classes and turns each field
' into an ExifTag that carries the tag number, a key name, a caption and a display string. A
' constructor builds a BitmapFrame from a path, FileInfo, Uri or BitmapImage and keeps only that
' frame's BitmapMetadata. Each tag getter sends a WIC query path through QueryMetadata and formats
' what comes back. Nothing is cached, so every property read queries the metadata again. A getter
' copies text, maps a numeric code to a label, or decodes a rational through ValorExifURational or
' ValorExifRational. A missing tag yields ExifTag.Empty, except in Contrast, and Dispose drops the
' metadata reference that all getters depend on.
Imports System.IO
Imports System.Windows.Media.Imaging
Public Class MetadatosExif
    Implements IDisposable

#Region "Declaraciones "

    ''' <summary>
    ''' This is the only state the tag getters share. A constructor sets it once from the decoded
    ''' frame, and Dispose sets it to Nothing. QueryMetadata uses it without a null check. So while
    ''' it is Nothing, whether because the frame carried no metadata or because Dispose ran, any tag
    ''' getter throws NullReferenceException.
    ''' </summary>
    Private _metadatos As BitmapMetadata

#End Region
    ''' <summary>
    ''' A path string becomes a Uri of either kind. An absolute path such as C:\fotos\a.jpg parses
    ''' as a file Uri, and its LocalPath gives the path back. A relative one such as fotos\a.jpg
    ''' stays relative, and File.ReadAllBytes resolves its OriginalString against the process's
    ''' current directory.
    ''' </summary>
    Sub New(ByVal FullName As String)
        Me.New(New Uri(FullName, UriKind.RelativeOrAbsolute))
    End Sub

    ''' <summary>
    ''' FullName is always an absolute path, so this overload always takes the LocalPath branch.
    ''' FileInfo does not check that the file exists, so a missing file surfaces as
    ''' FileNotFoundException only when the Uri constructor reads the bytes.
    ''' </summary>
    Sub New(ByVal pfileInfoImagen As FileInfo)
        Me.New(New Uri(pfileInfoImagen.FullName, UriKind.RelativeOrAbsolute))
    End Sub

    ''' <summary>
    ''' All path-based constructors end here. A missing or undecodable file throws here, not on the
    ''' first property read. The frame is read from a copy of the file's bytes, so the file is not
    ''' held open and can be renamed at once.
    ''' </summary>
    Sub New(ByVal imageUri As Uri)
        ' LocalPath is used for absolute Uris because it turns the file Uri back into a Windows
        ' path, for instance %20 back into a space. Reading LocalPath on a relative Uri throws
        ' InvalidOperationException, which is why the original text is used in that case.
        Dim frame As BitmapFrame
        ' creamos el objeto BitmapSource con los metadatos de la imagen
        frame = BitmapFrame.Create(New MemoryStream(File.ReadAllBytes(If(imageUri.IsAbsoluteUri, imageUri.LocalPath, imageUri.OriginalString))), BitmapCreateOptions.DelayCreation, BitmapCacheOption.None)
        ' Obtenemos los metadatos del BitmapFrame
        _metadatos = CType(frame.Metadata, BitmapMetadata)

    End Sub

    ''' <summary>
    ''' Takes metadata from an image that is already loaded, so no file is opened here. The result
    ''' depends on the metadata WPF attaches to a frame built from that BitmapImage. If the frame's
    ''' Metadata is Nothing, construction still succeeds, but every tag getter later throws.
    ''' </summary>
    Sub New(ByVal bi As BitmapImage)
        Dim frame As BitmapFrame
        ' creamos el objeto BitmapSource con los metadatos de la imagen
        frame = BitmapFrame.Create(bi)
        ' Obtenemos los metadatos del BitmapFrame
        _metadatos = CType(frame.Metadata, BitmapMetadata)

    End Sub

    ''' <summary>
    ''' This is the single gateway for every tag getter. It calls ContainsQuery before GetQuery so
    ''' that an absent tag comes back as Nothing, which each getter turns into ExifTag.Empty. A
    ''' present tag comes back as whatever boxed type the metadata reader produced, and the getters
    ''' test that type before converting it. All paths start with /app1, the name WIC's query
    ''' language gives the JPEG APP1 segment.
    ''' </summary>
    Private Function QueryMetadata(ByVal query As String) As Object
        ' Ver la estructura de los metadatos en la documentación de MSDN
        ' http://msdn.microsoft.com/es-es/library/aa473783
        ' Ver: Propiedades de carácter XMP
        If _metadatos.ContainsQuery(query) Then
            Return _metadatos.GetQuery(query)
        End If
        Return Nothing
    End Function
#Region "GETS"
    ''' <summary>
    ''' Text tags like this one go through CStr. An empty string stored in the file still yields a
    ''' tag, because only a missing query gives Empty. A value that VB cannot convert to String
    ''' makes the getter throw InvalidCastException instead of returning Empty, and the other
    ''' plain-text getters behave the same way.
    ''' </summary>
    Public ReadOnly Property DocumentName() As ExifTag
        Get
            Dim o As Object = QueryMetadata("/app1/ifd/exif:{uint=269}")
            If o IsNot Nothing Then
                Return New ExifTag(269, "Exif.Image.DocumentName", "Nombre del documento", CStr(o))
            End If
            Return ExifTag.Empty
        End Get
    End Property

    ''' <summary>
    ''' Tag 270 is read from the same directory as 269. The text is returned exactly as read, with
    ''' no trimming of spaces the writer may have padded it with.
    ''' </summary>
    Public ReadOnly Property ImageDescription() As ExifTag
        Get
            Dim o As Object = QueryMetadata("/app1/ifd/exif:{uint=270}")
            If o IsNot Nothing Then
                Return New ExifTag(270, "Exif.Image.ImageDescription", "Título de la imagen", CStr(o))
            End If
            Return ExifTag.Empty
        End Get
    End Property

    ''' <summary>
    ''' The manufacturer text is passed through unchanged, with no trimming here. Tags 271 and 272
    ''' are independent reads, so one can be Empty while the other has a value.
    ''' </summary>
    Public ReadOnly Property EquipoFabricante() As ExifTag
        Get
            Dim o As Object = QueryMetadata("/app1/ifd/exif:{uint=271}")
            If o IsNot Nothing Then
                Return New ExifTag(271, "Exif.Image.Make", "Fabricante del equipo", CStr(o))
            End If
            Return ExifTag.Empty
        End Get
    End Property

    Public ReadOnly Property EquipoModelo() As ExifTag
        Get
            Dim o As Object = QueryMetadata("/app1/ifd/exif:{uint=272}")
            If o IsNot Nothing Then
                Return New ExifTag(272, "Exif.Image.Model", "El nombre del equipo", CStr(o))
            End If
            Return ExifTag.Empty
        End Get
    End Property

    ''' <summary>
    ''' Codes 1 to 8 map to a Spanish description of the mirroring and rotation, and any other code,
    ''' 0 or 9 for instance, gives "Unknown". For example, a stored 6 yields "Rotar 90 grados en
    ''' sentido horario " with its trailing space kept, which matters to callers that compare the
    ''' text.
    ''' </summary>
    Public ReadOnly Property Orientacion() As ExifTag
        Get
            Dim orientation As String = String.Empty
            Dim o As Object = QueryMetadata("/app1/ifd/exif:{uint=274}")
            If o IsNot Nothing Then
                'Ver: /app1/ifd/exif:{uint=274}
                Dim orienType As UShort? = CType(o, UShort?)
                If Not orienType Is Nothing Then
                    Select Case orienType.Value
                        Case 1
                            orientation = "Horizontal (normal)"
                        Case 2
                            orientation = "Espejo horizontal"
                        Case 3
                            orientation = "Rotar 180"
                        Case 4
                            orientation = "Espejo vertical"
                        Case 5
                            orientation = "Espejo horizontal y Rotar 270 en sentido horario"
                        Case 6
                            orientation = "Rotar 90 grados en sentido horario "
                        Case 7
                            orientation = "Espejo horizontal y Rotar 90 en sentido horario"
                        Case 8
                            orientation = "Rotar 270 grados en sentido horario"
                        Case Else
                            orientation = "Unknown"
                    End Select
                Else
                    orientation = "Unknown"
                End If
                ' The tag is built for every stored code, known or not, so a caller sees "Unknown"
                ' rather than Empty for an out-of-range value. Empty here means only that the tag
                ' is absent, and the other code-mapping getters follow the same rule.
                Return New ExifTag(274, "Exif.Image.Orientation", "Orientación", orientation)
            End If
            Return ExifTag.Empty
        End Get
    End Property

    Public ReadOnly Property HorizontalResolution() As ExifTag
        Get
            Dim o As Object = QueryMetadata("/app1/ifd/exif:{uint=282}")
            If o IsNot Nothing Then
                'Ver: /app1/ifd/exif:{uint=282}
                If o.GetType() Is GetType(ULong) Then
                    Dim u As ULong = CType(o, ULong)
                    ' Splitting the packed value into numerator and denominator happens inside
                    ' ValorExifURational, not here.
                    Dim xer As New ValorExifURational(u)
                    Return New ExifTag(282, "Exif.Image.XResolution", "Resolución horizontal (px) ", Convert.ToString(xer.ToDouble))
                End If
            End If
            Return ExifTag.Empty
        End Get
    End Property

    ''' <summary>
    ''' Mirrors HorizontalResolution for tag 283. The two are separate reads, so a file with only
    ''' one of them gives one number and one Empty.
    ''' </summary>
    Public ReadOnly Property VerticalResolution() As ExifTag
        Get
            Dim o As Object = QueryMetadata("/app1/ifd/exif:{uint=283}")
            If o IsNot Nothing Then
                'Ver: /app1/ifd/exif:{uint=283}
                If o.GetType() Is GetType(ULong) Then
                    Dim u As ULong = CType(o, ULong)
                    Dim xer As New ValorExifURational(u)
                    Return New ExifTag(283, "Exif.Image.YResolution", "Resolución vertical (px) ", Convert.ToString(xer.ToDouble))
                End If
            End If
            Return ExifTag.Empty
        End Get
    End Property

    ''' <summary>
    ''' Unlike most code getters, both an unlisted code and the Else branch give "Desconocido",
    ''' never "Unknown". This class does not combine the unit with the resolution getters, so
    ''' callers must pair them themselves.
    ''' </summary>
    Public ReadOnly Property ResolutionUnit() As ExifTag
        Get
            Dim resUnit As String = String.Empty
            Dim o As Object = QueryMetadata("/app1/ifd/exif:{uint=296}")
            If o IsNot Nothing Then
                Dim u As UShort? = CType(o, UShort?)
                If Not u Is Nothing Then
                    Select Case u.Value
                        Case 1
                            resUnit = "Ninguno"
                        Case 2
                            resUnit = "Pulgadas"
                        Case 3
                            resUnit = "Centímetros"
                        Case Else
                            resUnit = "Desconocido"
                    End Select
                Else
                    resUnit = "Desconocido"
                End If
                Return New ExifTag(296, "Exif.Image.ResolutionUnit", "Unidad de medida", resUnit)
            End If
            Return ExifTag.Empty
        End Get
    End Property

    Public ReadOnly Property CreationSoftware() As ExifTag
        Get
            Dim o As Object = QueryMetadata("/app1/ifd/exif:{uint=305}")
            If o IsNot Nothing Then
                Return New ExifTag(305, "Exif.Image.Software", "Nombre y versión del firmware", CStr(o))
            End If
            Return ExifTag.Empty
        End Get
    End Property

    ''' <summary>
    ''' The raw text, normally in the colon-separated EXIF date form, goes to ValorExifStringFecha,
    ''' and its ToString becomes the value. No parsing or validation happens in this getter, so what
    ''' that class does with malformed text decides the output.
    ''' </summary>
    Public ReadOnly Property DateTimeImageCreation() As ExifTag
        Get
            Dim o As Object = QueryMetadata("/app1/ifd/exif:{uint=306}")
            If o IsNot Nothing Then
                Dim sFechaHora As String = CStr(o)
                Dim evs1 As New ValorExifStringFecha(sFechaHora)
                Return New ExifTag(306, "Exif.Image.DateTime", "Fecha de creación de la imagen", evs1.ToString())
            End If
            Return ExifTag.Empty
        End Get
    End Property

    Public ReadOnly Property Copyright() As ExifTag
        Get
            Dim o As Object = QueryMetadata("/app1/ifd/exif:{uint=33432}")
            If o IsNot Nothing Then
                Return New ExifTag(33432, "Exif.Image.Copyright", "Copyright information", CStr(o))
            End If
            Return ExifTag.Empty
        End Get
    End Property

    ''' <summary>
    ''' Reports the time as 1/x seconds whenever the numerator exceeds 1 and is below the
    ''' denominator. Otherwise, a long exposure among them, the stored fraction is left as it is.
    ''' </summary>
    Public ReadOnly Property ExposureTime() As ExifTag
        Get
            Dim o As Object = QueryMetadata("/app1/ifd/exif/subifd:{uint=33434}")
            If o IsNot Nothing Then
                'Ver: /app1/ifd/exif/subifd:{uint=33434}
                'Ver: tiempo de exposición fracción
                If o.GetType() Is GetType(ULong) Then
                    ' The sub-directory path is used here. Only a boxed ULong is decoded; any
                    ' other type gives Empty.
                    Dim u As ULong = CType(o, ULong)
                    Dim xer As New ValorExifURational(u)
                    'Cuando el numerador es mayor a 1, entonces lo divido
                    '  por el numerador, para que la divisio siempre
                    '  sea (1/algunNumero) Seg
                    If xer.Numerador > 1 AndAlso xer.Numerador < xer.Denominador Then
                        ' Worked example: a stored 10/2500 has a numerator of 10, which is above 1
                        ' and below 2500. The denominator becomes CUInt(250.0) = 250 and the
                        ' numerator becomes 1. With 3/1000, the quotient 333.33 is rounded to 333
                        ' by CUInt, which rounds to nearest with halves to even. A stored 1/60 or
                        ' a long 30/1 skips this block.
                        xer.Denominador = CUInt(xer.Denominador / xer.Numerador)
                        xer.Denominador = Math.Floor(xer.Denominador)
                        xer.Numerador = 1
                    End If
                    ' ValorExifURational.ToString formats the fraction, whether reduced or as
                    ' stored, and " seg" is always appended.
                    Return New ExifTag(33434, "Exif.Image.ExposureTime", "Tiempo de exposición en segundos", xer.ToString & " seg")
                End If
            End If
            Return ExifTag.Empty
        End Get
    End Property

    Public ReadOnly Property FNumber() As ExifTag
        Get
            Dim o As Object = QueryMetadata("/app1/ifd/exif/subifd:{uint=33437}")
            If o IsNot Nothing Then
                'Ver: /app1/ifd/exif/subifd:{uint=33437}
                'Ver: apertura del diafragma F
                If o.GetType() Is GetType(ULong) Then
                    Dim u As ULong = CType(o, ULong)
                    Dim xer As New ValorExifURational(u)
                    ' Example: 28/10 gives 2.8, and the value reads "F/ 2.8", with a space after
                    ' the slash, unlike MinApertureValue. A zero denominator produces a quotient
                    ' that cannot become a Decimal, so the getter throws instead of returning
                    ' Empty.
                    Dim valorF As Decimal = xer.Numerador / xer.Denominador
                    Return New ExifTag(33437, "Exif.Image.FNumber", "Apertura del diafragma", "F/ " & valorF.ToString)
                End If
            End If
            Return ExifTag.Empty
        End Get
    End Property

    ''' <summary>
    ''' Codes 0 to 9 map to labels. Code 0, "No definido", has its own text, distinct from the
    ''' "Desconocido" given to codes above 9.
    ''' </summary>
    Public ReadOnly Property ExposureProgram() As ExifTag
        Get
            Dim exp As String = String.Empty
            Dim o As Object = QueryMetadata("/app1/ifd/exif/subifd:{uint=34850}")
            If o IsNot Nothing Then
                'Ver: /app1/ifd/exif/subifd:{uint=34850}
                'Ver:  programa de exposición
                Dim expType As UShort? = CType(o, UShort?)
                If Not expType Is Nothing Then
                    Select Case expType.Value
                        Case 0
                            exp = "No definido"
                        Case 1
                            exp = "Manual"
                        Case 2
                            exp = "Programa Normal"
                        Case 3
                            exp = "Prioridad de apertura"
                        Case 4
                            exp = "Prioridad de velocidad de obturación"
                        Case 5
                            exp = "Creativa (velocidad lenta)"
                        Case 6
                            exp = "Acción (alta velocidad)"
                        Case 7
                            exp = "Retrato"
                        Case 8
                            exp = "Paisaje"
                        Case 9
                            exp = "Bulb"
                        Case Else
                            exp = "Desconocido"
                    End Select
                Else
                    exp = "Unknown"
                End If
                Return New ExifTag(34850, "Exif.Photo.ExposureProgram", "Programa de exposición", exp)
            End If
            Return ExifTag.Empty
        End Get
    End Property

    ''' <summary>
    ''' Only a boxed UShort is accepted; a stored value of any other type returns Empty even though
    ''' the tag exists. For a stored 200, the value reads "ISO-200".
    ''' </summary>
    Public ReadOnly Property IsoSpeed() As ExifTag
        Get
            Dim o As Object = QueryMetadata("/app1/ifd/exif/subifd:{uint=34855}")
            If o IsNot Nothing Then
                'Ver: /app1/ifd/exif/subifd:{uint=34855}
                'Ver:  número ISO
                If o.GetType() Is GetType(UShort) Then
                    Dim us As UShort = CType(o, UShort)
                    Return New ExifTag(34855, "Exif.Image.ISOSpeedRatings", "Número ISO", "ISO-" & us.ToString)
                End If
            End If
            Return ExifTag.Empty
        End Get
    End Property

    ''' <summary>
    ''' Uses the same ValorExifStringFecha formatting as DateTimeImageCreation, but reads the
    ''' sub-directory tag 36867. The date getters are independent reads and may return different
    ''' texts for the same image.
    ''' </summary>
    Public ReadOnly Property DateTimeOriginal() As ExifTag
        Get
            Dim o As Object = QueryMetadata("/app1/ifd/exif/subifd:{uint=36867}")
            If o IsNot Nothing Then
                'Ver: /app1/ifd/exif/subifd:{uint=36867}
                'Ver:  Tomado en la fecha y hora
                'Ver:  formato: '2021:09:28 01:59:53.63'
                Dim sFechaHora As String = CStr(o)
                Dim evs1 As New ValorExifStringFecha(sFechaHora)
                Return New ExifTag(36867, "Exif.Image.DateTimeOriginal", "Fecha de generación metadatos Exif", evs1.ToString())
            End If
            Return ExifTag.Empty
        End Get
    End Property

    ''' <summary>
    ''' Tag 36868 gets the same string-to-ValorExifStringFecha treatment as the other two dates.
    ''' Absent text gives Empty.
    ''' </summary>
    Public ReadOnly Property CreateDate() As ExifTag
        Get
            Dim o As Object = QueryMetadata("/app1/ifd/exif/subifd:{uint=36868}")
            If o IsNot Nothing Then
                'Ver: /app1/ifd/exif/subifd:{uint=36868}
                'Ver:  Fecha y hora de creación
                'Ver:  formato: '2021:09:28 01:59:53.63'
                Dim sFechaHora As String = CStr(o)
                Dim evs1 As New ValorExifStringFecha(sFechaHora)
                Return New ExifTag(36868, "Exif.Image.CreateDate", "Fecha y hora de creación ", evs1.ToString())
            End If
            Return ExifTag.Empty
        End Get
    End Property

    Public ReadOnly Property ShutterSpeedValue() As ExifTag
        Get
            Dim o As Object = QueryMetadata("/app1/ifd/exif/subifd:{uint=37377}")
            If o IsNot Nothing Then
                'Ver: /app1/ifd/exif/subifd:{uint=37377}
                'Ver:  velocidad de obturación
                If o.GetType() Is GetType(Long) Then
                    Dim lg As Long = CType(o, Long)
                    Dim evr As New ValorExifRational(lg)
                    ' The caption ends with a tab character, which callers that align columns will
                    ' see.
                    Return New ExifTag(37377, "Exif.Image.ShutterSpeedValue", "velocidad de obturación" & vbTab, "1/" & Math.Round(2 ^ evr.ToDouble, 0).ToString)
                End If
            End If
            Return ExifTag.Empty
        End Get
    End Property

    Public ReadOnly Property ApertureValue() As ExifTag
        Get
            Dim o As Object = QueryMetadata("/app1/ifd/exif/subifd:{uint=37378}")
            If o IsNot Nothing Then
                'Ver: /app1/ifd/exif/subifd:{uint=37378}
                'Ver:  The lens aperture.
                If o.GetType() Is GetType(ULong) Then
                    Dim u As ULong = CType(o, ULong)
                    Dim evur As New ValorExifURational(u)
                    Return New ExifTag(37378, "Exif.Image.ApertureValue", "The lens aperture. ", Math.Round(Math.Sqrt(2) ^ evur.ToDouble, 2).ToString)
                End If
            End If
            Return ExifTag.Empty
        End Get
    End Property

    Public ReadOnly Property BrightnessValue() As ExifTag
        Get
            Dim o As Object = QueryMetadata("/app1/ifd/exif/subifd:{uint=37379}")
            If o IsNot Nothing Then
                'Ver: /app1/ifd/exif/subifd:{uint=37379}
                'Ver:  BrightnessValue
                If o.GetType() Is GetType(Long) Then
                    Dim lg As Long = CType(o, Long)
                    Dim evr As New ValorExifRational(lg)
                    Return New ExifTag(37379, "Exif.Image.BrightnessValue", "The value of brightness.", Math.Round(evr.ToDouble, 4).ToString)
                End If
            End If
            Return ExifTag.Empty
        End Get
    End Property

    Public ReadOnly Property ExposureBiasValue() As ExifTag
        Get
            Dim o As Object = QueryMetadata("/app1/ifd/exif/subifd:{uint=37380}")
            If o IsNot Nothing Then
                'Ver: /app1/ifd/exif/subifd:{uint=37380}
                'Ver:  Compensación de exposición.
                If o.GetType() Is GetType(Long) Then
                    Dim lg As Long = CType(o, Long)
                    Dim evr As New ValorExifRational(lg)
                    Return New ExifTag(37380, "Exif.Image.ExposureBiasValue", "Compensación de exposición.", Math.Round(evr.ToDouble, 2).ToString & " eV")
                End If
            End If
            Return ExifTag.Empty
        End Get
    End Property

    Public ReadOnly Property MinApertureValue() As ExifTag
        Get
            Dim o As Object = QueryMetadata("/app1/ifd/exif/subifd:{uint=37381}")
            If o IsNot Nothing Then
                'Ver: /app1/ifd/exif/subifd:{uint=37381}
                'Ver:  MaxApertureValue
                If o.GetType() Is GetType(ULong) Then
                    Dim u As ULong = CType(o, ULong)
                    Dim evur As New ValorExifURational(u)
                    Return New ExifTag(37381, "Exif.Image.MaxApertureValue", "Apertura máxima de la lente.", "F/" & Math.Round(Math.Sqrt(2) ^ evur.ToDouble, 2).ToString)
                End If
            End If
            Return ExifTag.Empty
        End Get
    End Property

    Public ReadOnly Property SubjectDistance() As ExifTag
        Get
            Dim o As Object = QueryMetadata("/app1/ifd/exif/subifd:{uint=37382}")
            If o IsNot Nothing Then
                'Ver: /app1/ifd/exif/subifd:{uint=37382}
                'Ver:  SubjectDistance
                If o.GetType() Is GetType(Long) Then
                    Dim lg As Long = CType(o, Long)
                    Dim evr As New ValorExifRational(lg)
                    Return New ExifTag(37382, "Exif.Image.SubjectDistance", "Distancia de toma.", evr.ToDouble().ToString)
                End If
            End If
            Return ExifTag.Empty
        End Get
    End Property

    ''' <summary>
    ''' Codes 0 to 6 and 255 have labels. Code 0 and any unlisted code share "Desconocido", so the
    ''' text alone cannot tell them apart.
    ''' </summary>
    Public ReadOnly Property MeteringMode() As ExifTag
        Get
            Dim metering As String = String.Empty
            Dim o As Object = QueryMetadata("/app1/ifd/exif/subifd:{uint=37383}")
            If o IsNot Nothing Then
                'Ver: /app1/ifd/exif/subifd:{uint=37383}
                'Ver:  MeteringMode
                Dim u As UShort? = CType(o, UShort?)
                If Not u Is Nothing Then
                    Select Case u.Value
                        Case 0
                            metering = "Desconocido"
                        Case 1
                            metering = "Promedio"
                        Case 2
                            metering = "Media ponderada en el centro"
                        Case 3
                            metering = "Punto"
                        Case 4
                            metering = "Multi-punto"
                        Case 5
                            metering = "Multi-segmentos"
                        Case 6
                            metering = "Parcial"
                        Case 255
                            metering = "Otros"
                        Case Else
                            metering = "Desconocido"
                    End Select
                Else
                    metering = "Unknown"
                End If
                Return New ExifTag(37383, "Exif.Image.MeteringMode", "Modo de medición", metering)
            End If
            Return ExifTag.Empty
        End Get
    End Property

    ''' <summary>
    ''' No labels exist for 5 to 8 or 25 to 254; those codes fall to "Desconocido" like 0 does,
    ''' while 255 is "Otros".
    ''' </summary>
    Public ReadOnly Property LightSource() As ExifTag
        Get
            Dim fuente As String = String.Empty
            Dim o As Object = QueryMetadata("/app1/ifd/exif/subifd:{uint=37384}")
            If o IsNot Nothing Then
                'Ver: /app1/ifd/exif/subifd:{uint=37384}
                'Ver:  LightSource
                Dim u As UShort? = CType(o, UShort?)
                If Not u Is Nothing Then
                    Select Case u.Value
                        Case 0
                            fuente = "Desconocido"
                        Case 1
                            fuente = "Luz del día"
                        Case 2
                            fuente = "Fluorescente"
                        Case 3
                            fuente = "Tungsteno (incandescente)"
                        Case 4
                            fuente = "Flash"
                        Case 9
                            fuente = "Buen Tiempo"
                        Case 10
                            fuente = "Nublado"
                        Case 11
                            fuente = "Muy cubierto"
                        Case 12
                            fuente = "Fluorescente luz diurna"
                        Case 13
                            fuente = "Fluorescente blanco día"
                        Case 14
                            fuente = "Fluorescente blanca frío"
                        Case 15
                            fuente = "fluorescente blanca"
                        Case 16
                            fuente = "Fluorescente blanca cálida"
                        Case 17
                            fuente = "Estándar Luz A"
                        Case 18
                            fuente = "Estándar Luz B"
                        Case 19
                            fuente = "Estándar Luz C"
                        Case 20
                            fuente = "D55"
                        Case 21
                            fuente = "D65"
                        Case 22
                            fuente = "D75"
                        Case 23
                            fuente = "D50"
                        Case 24
                            fuente = "Tungsteno de estudio ISO"
                        Case 255
                            fuente = "Otros"
                        Case Else
                            fuente = "Desconocido"
                    End Select
                Else
                    fuente = "Unknown"
                End If
                Return New ExifTag(37384, "Exif.Photo.LightSource", "El tipo de fuente de luz", fuente)
            End If
            Return ExifTag.Empty
        End Get
    End Property

    ''' <summary>
    ''' The stored number is the whole EXIF flash bit field, matched as a single value rather than
    ''' bit by bit. So only the listed combinations get a text, and any other, such as 23, becomes
    ''' "Desconocido". For example, 25 gives "Auto, Disparado".
    ''' </summary>
    Public ReadOnly Property Flash() As ExifTag
        Get
            Dim flash_ As String = String.Empty
            Dim o As Object = QueryMetadata("/app1/ifd/exif/subifd:{uint=37385}")
            If o IsNot Nothing Then
                'Ver: /app1/ifd/exif/subifd:{uint=37385}
                'Ver:  Flash
                Dim u As UShort? = CType(o, UShort?)
                If Not u Is Nothing Then
                    Select Case u.Value
                        Case 0
                            flash_ = "Sin Flash"
                        Case 1
                            flash_ = "Disparado"
                        Case 5
                            flash_ = "Disparado, no se detectó retorno"
                        Case 7
                            flash_ = "Disparado, retorno detectado"
                        Case 8
                            flash_ = "On, no disparado"
                        Case 9
                            flash_ = "On, Disparado"
                        Case 13
                            flash_ = "On, no retorno detectada"
                        Case 15
                            flash_ = "On, retorno detectado"
                        Case 16
                            flash_ = "Off, no disparado"
                        Case 20
                            flash_ = "Off, no disparado, no se detectó retorno"
                        Case 24
                            flash_ = "Auto, no disparado"
                        Case 25
                            flash_ = "Auto, Disparado"
                        Case 29
                            flash_ = "Auto, Disparado, no se detectó retorno"
                        Case 31
                            flash_ = "Auto, Disparado, retorno detectado"
                        Case 32
                            flash_ = "Modo sin flash"
                        Case 48
                            flash_ = "Off, sin flash"
                        Case 65
                            flash_ = "Disparado, reducción de ojos rojos"
                        Case 69
                            flash_ = "Disparado, reducción de ojos rojos, no se detectó retorno"
                        Case 71
                            flash_ = "Disparado, reducción de ojos rojos, retorno detectado"
                        Case 73
                            flash_ = "On, reducción de ojos rojos"
                        Case 77
                            flash_ = "On, reducción de ojos rojos,  no se detectó retorno"
                        Case 79
                            flash_ = "On, reducción de ojos rojos, retorno detectado"
                        Case 80
                            flash_ = "Off, reducción de ojos rojos"
                        Case 88
                            flash_ = "Auto, no disparado, reducción de ojos rojos"
                        Case 89
                            flash_ = "Auto, Disparado, reducción de ojos rojos"
                        Case 93
                            flash_ = "Auto, Disparado, reducción de ojos rojos, no se detectó retorno"
                        Case 95
                            flash_ = "Auto, Disparado, reducción de ojos rojos, retorno detectado"
                        Case Else
                            flash_ = "Desconocido"
                    End Select
                Else
                    flash_ = "Unknown"
                End If
                Return New ExifTag(37385, "Exif.Image.Flash", "Unidad de medida", flash_)
            End If
            Return ExifTag.Empty
        End Get
    End Property

    ''' <summary>
    ''' The quotient of numerator and denominator is printed unrounded in the current culture,
    ''' followed by " mm". So 50/1 gives "50 mm", and 183/10 gives "18.3 mm", or "18,3 mm" in a
    ''' comma culture.
    ''' </summary>
    Public ReadOnly Property FocalLength() As ExifTag
        Get
            Dim o As Object = QueryMetadata("/app1/ifd/exif/subifd:{uint=37386}")
            If o IsNot Nothing Then
                'Ver: /app1/ifd/exif/subifd:{uint=37386}
                'Ver:  FocalLength
                If o.GetType() Is GetType(ULong) Then
                    Dim u As ULong = CType(o, ULong)
                    Dim evur As New ValorExifURational(u)
                    Return New ExifTag(37386, "Exif.Image.FocalLength", "Distancia focal en mm.", (evur.Numerador / evur.Denominador).ToString & " mm")
                End If
            End If
            Return ExifTag.Empty
        End Get
    End Property

    ''' <summary>
    ''' Codes 1, 2 and 65533 to 65535 have labels. Some labels carry trailing spaces, for instance
    ''' "Uncalibrated " for 65535, which matters to callers that compare the text.
    ''' </summary>
    Public ReadOnly Property ColorSpace() As ExifTag
        Get
            Dim esp As String = String.Empty
            Dim o As Object = QueryMetadata("/app1/ifd/exif/subifd:{uint=40961}")
            If o IsNot Nothing Then
                'Ver: /app1/ifd/exif/subifd:{uint=40961}
                'Ver:  ColorSpace
                Dim u As UShort? = CType(o, UShort?)
                If Not u Is Nothing Then
                    Select Case u.Value
                        Case 1
                            esp = "sRGB"
                        Case 2
                            esp = "Adobe RGB"
                        Case 65533
                            esp = "Wide Gamut RGB"
                        Case 65534
                            esp = "ICC Profile "
                        Case 65535
                            esp = "Uncalibrated "
                        Case Else
                            esp = "Desconocido"
                    End Select
                Else
                    esp = "Unknown"
                End If
                Return New ExifTag(40961, "Exif.Photo.ColorSpace", "Espacio de color", esp)
            End If
            Return ExifTag.Empty
        End Get
    End Property

    ''' <summary>
    ''' A UInteger is taken directly, and anything else goes through Convert.ToUInt32, so a width
    ''' stored as a 16-bit value prints the same way. A value that cannot be converted, such as a
    ''' negative number or a non-numeric object, throws from the getter instead of giving Empty.
    ''' </summary>
    Public ReadOnly Property Width() As ExifTag
        Get
            Dim uIntFile As UInteger?
            Dim o As Object = QueryMetadata("/app1/ifd/exif/subifd:{uint=40962}")
            If o IsNot Nothing Then
                'Ver:  /app1/ifd/exif/subifd:{uint=40962}
                'Ver:  Width
                If o.GetType() Is GetType(UInteger) Then
                    uIntFile = CType(o, UInteger?)
                Else
                    uIntFile = Convert.ToUInt32(o)
                End If
                Return New ExifTag(40962, "Exif.Photo.PixelXDimension", "Dimension X de la imagen en Pixels", Convert.ToString(uIntFile))
            End If
            Return ExifTag.Empty
        End Get
    End Property

    ''' <summary>
    ''' Uses the same conversion rules as Width, for tag 40963. The two are read separately, so a
    ''' file with only one of them gives one value and one Empty.
    ''' </summary>
    Public ReadOnly Property Height() As ExifTag
        Get
            Dim uIntFile As UInteger?
            Dim o As Object = QueryMetadata("/app1/ifd/exif/subifd:{uint=40963}")
            If o IsNot Nothing Then
                'Ver:  /app1/ifd/exif/subifd:{uint=40963}
                'Ver:  Height
                If o.GetType() Is GetType(UInteger) Then
                    uIntFile = CType(o, UInteger?)
                Else
                    uIntFile = Convert.ToUInt32(o)
                End If
                Return New ExifTag(40963, "Exif.Photo.PixelYDimension", "Dimension Y de la imagen en Pixels", Convert.ToString(uIntFile))
            End If
            Return ExifTag.Empty
        End Get
    End Property

    ''' <summary>
    ''' Same codes as ResolutionUnit: 1 is "Ninguno", 2 inches and 3 centimetres.
    ''' </summary>
    Public ReadOnly Property FocalPlaneResolutionUnit() As ExifTag
        Get
            ' Codes 4 and 5 extend the ResolutionUnit list to millimetres and micrometres. Unlike
            ' ResolutionUnit, the Else branch here gives "Unknown" rather than "Desconocido".
            Dim resUnit As String = String.Empty
            Dim o As Object = QueryMetadata("/app1/ifd/exif/subifd:{uint=41488}")
            If o IsNot Nothing Then
                'Ver: /app1/ifd/exif/subifd:{uint=41488}
                'Ver:  FocalPlaneResolutionUnit
                Dim u As UShort? = CType(o, UShort?)
                If Not u Is Nothing Then
                    Select Case u.Value
                        Case 1
                            resUnit = "Ninguno"
                        Case 2
                            resUnit = "Pulgadas (inches)"
                        Case 3
                            resUnit = "Centímetros (cm)"
                        Case 4
                            resUnit = "Milímetros (mm)"
                        Case 5
                            resUnit = "Micrómetros (um)"
                        Case Else
                            resUnit = "Desconocido"
                    End Select
                Else
                    resUnit = "Unknown"
                End If
                Return New ExifTag(41488, "Exif.Photo.FocalPlaneResolutionUnit", "Unidad de resolución del plano focal", resUnit)
            End If
            Return ExifTag.Empty
        End Get
    End Property

    ''' <summary>
    ''' Code 6 has no label, so it falls to "Desconocido" along with anything outside 1 to 8.
    ''' </summary>
    Public ReadOnly Property SensingMethod() As ExifTag
        Get
            Dim sensor As String = String.Empty
            Dim o As Object = QueryMetadata("/app1/ifd/exif/subifd:{uint=41495}")
            If o IsNot Nothing Then
                'Ver: /app1/ifd/exif/subifd:{uint=41495}
                'Ver:  SensingMethod
                Dim sens As UShort? = CType(o, UShort?)
                If Not sens Is Nothing Then
                    Select Case sens.Value
                        Case 1
                            sensor = "No definido"
                        Case 2
                            sensor = "Área de color de un chip"
                        Case 3
                            sensor = "Área de color de dos chip"
                        Case 4
                            sensor = "Área de color de tres chip"
                        Case 5
                            sensor = "Área de color secuencial "
                        Case 7
                            sensor = "Trilineal "
                        Case 8
                            sensor = "color lineal secuencial"
                        Case Else
                            sensor = "Desconocido"
                    End Select
                Else
                    sensor = "Unknown"
                End If
                Return New ExifTag(41495, "Exif.Photo.SensingMethod", "Método de detección", sensor)
            End If
            Return ExifTag.Empty
        End Get
    End Property

    ''' <summary>
    ''' When the value is a BitmapMetadataBlob, its first byte is the code; for example, 3 gives
    ''' "Cámara digital". The numbered texts tell which branch rejected the value: (2) means an
    ''' unlisted byte, and (3) means a value that is not a blob.
    ''' </summary>
    Public ReadOnly Property FileSource() As ExifTag
        Get
            Dim tipoArchivo As String = String.Empty
            Dim o As Object = QueryMetadata("/app1/ifd/exif/subifd:{uint=41728}")
            If o IsNot Nothing Then
                'Ver: /app1/ifd/exif/subifd:{uint=41728}
                'Ver:  FileSource
                If o.GetType() Is GetType(BitmapMetadataBlob) Then
                    ' GetBlobValue returns the field's raw bytes, and only byte 0 is examined. An
                    ' empty blob makes byt(0) throw IndexOutOfRangeException.
                    Dim byt As Byte() = (CType(o, BitmapMetadataBlob)).GetBlobValue
                    Dim codigo As Integer? = CInt(byt(0))
                    If codigo Is Nothing Then
                        tipoArchivo = "Desconocido(1)"
                    Else
                        Select Case codigo
                            Case 1
                                tipoArchivo = "Escáner de película "
                            Case 2
                                tipoArchivo = "Escáner de impresión"
                            Case 3
                                tipoArchivo = "Cámara digital"
                            Case Else
                                tipoArchivo = "Desconocido(2)"
                        End Select
                    End If
                Else
                    tipoArchivo = "Desconocido(3)"
                End If
                Return New ExifTag(41728, "Exif.Photo.FileSource", "archivo de origen", tipoArchivo)
            End If
            Return ExifTag.Empty
        End Get
    End Property

    ''' <summary>
    ''' Only 0 and 1 are named. The caption ends with a tab, like the one in ShutterSpeedValue.
    ''' </summary>
    Public ReadOnly Property CustomRendered() As ExifTag
        Get
            Dim render As String = String.Empty
            Dim o As Object = QueryMetadata("/app1/ifd/exif/subifd:{uint=41985}")
            If o IsNot Nothing Then
                'Ver: /app1/ifd/exif/subifd:{uint=41985}
                'Ver:  CustomRendered
                Dim u As UShort? = CType(o, UShort?)
                If Not u Is Nothing Then
                    Select Case u.Value
                        Case 0
                            render = "Normal"
                        Case 1
                            render = "Personalizada"
                        Case Else
                            render = "Desconocido"
                    End Select
                Else
                    render = "Unknown"
                End If
                Return New ExifTag(41985, "Exif.Photo.CustomRendered", "Presentación personalizada" & vbTab, render)
            End If
            Return ExifTag.Empty
        End Get
    End Property

    ''' <summary>
    ''' Code 2 gives text with a leading space, " Alto rango dinámico", which callers that trim or
    ''' compare the text must allow for.
    ''' </summary>
    Public ReadOnly Property ExposureMode() As ExifTag
        Get
            Dim modoExposicion As String = String.Empty
            Dim o As Object = QueryMetadata("/app1/ifd/exif/subifd:{uint=41986}")
            If o IsNot Nothing Then
                'Ver: /app1/ifd/exif/subifd:{uint=41986}
                'Ver:  ExposureMode
                Dim u As UShort? = CType(o, UShort?)
                If Not u Is Nothing Then
                    Select Case u.Value
                        Case 0
                            modoExposicion = "Auto"
                        Case 1
                            modoExposicion = "Manual"
                        Case 2
                            modoExposicion = " Alto rango dinámico"
                        Case Else
                            modoExposicion = "Desconocido"
                    End Select
                Else
                    modoExposicion = "Unknown"
                End If
                Return New ExifTag(41986, "Exif.Photo.ExposureMode", "Modo de exposición", modoExposicion)
            End If
            Return ExifTag.Empty
        End Get
    End Property

    ''' <summary>
    ''' Two codes are named; any other stored code reads "Desconocido", and only a missing tag gives
    ''' Empty.
    ''' </summary>
    Public ReadOnly Property WhiteBalance() As ExifTag
        Get
            Dim balanceBlancos As String = String.Empty
            Dim o As Object = QueryMetadata("/app1/ifd/exif/subifd:{uint=41987}")
            If o IsNot Nothing Then
                'Ver: /app1/ifd/exif/subifd:{uint=41987}
                'Ver:  WhiteBalance
                Dim u As UShort? = CType(o, UShort?)
                If Not u Is Nothing Then
                    Select Case u.Value
                        Case 0
                            balanceBlancos = "Auto"
                        Case 1
                            balanceBlancos = "Manual"
                        Case Else
                            balanceBlancos = "Desconocido"
                    End Select
                Else
                    balanceBlancos = "Unknown"
                End If
                Return New ExifTag(41987, "Exif.Photo.WhiteBalance", "Balance de blancos", balanceBlancos)
            End If
            Return ExifTag.Empty
        End Get
    End Property

    Public ReadOnly Property DigitalZoomRatio() As ExifTag
        Get
            Dim o As Object = QueryMetadata("/app1/ifd/exif/subifd:{uint=41988}")
            'Ver: /app1/ifd/exif/subifd:{uint=41988}
            'Ver:  DigitalZoomRatio
            If o IsNot Nothing AndAlso o.GetType() Is GetType(ULong) Then
                Dim u As ULong = CType(o, ULong)
                Dim evur As New ValorExifURational(u)
                Return New ExifTag(41988, "Exif.Photo.DigitalZoomRatio", "Relación de zoom digital", evur.ToDouble.ToString)
            End If
            Return ExifTag.Empty
        End Get
    End Property

    ''' <summary>
    ''' Codes 0 to 3 map to scene labels, and everything else reads "Desconocido".
    ''' </summary>
    Public ReadOnly Property SceneCaptureType() As ExifTag
        Get
            Dim sceneType As String = String.Empty
            Dim o As Object = QueryMetadata("/app1/ifd/exif/subifd:{uint=41990}")
            If o IsNot Nothing Then
                'Ver: /app1/ifd/exif/subifd:{uint=41990}
                'Ver:  SceneCaptureType
                Dim u As UShort? = CType(o, UShort?)
                If Not u Is Nothing Then
                    Select Case u.Value
                        Case 0
                            sceneType = "Estándar"
                        Case 1
                            sceneType = "Paisaje"
                        Case 2
                            sceneType = "Retrato"
                        Case 3
                            sceneType = "Noche"
                        Case Else
                            sceneType = "Desconocido"
                    End Select
                Else
                    sceneType = "Unknown"
                End If
                Return New ExifTag(41990, "Exif.Photo.SceneCaptureType", "Tipo de captura de escena", sceneType)
            End If
            Return ExifTag.Empty
        End Get
    End Property

    ''' <summary>
    ''' Code 0 is not listed, so it falls to "Desconocido" along with any code above 4.
    ''' </summary>
    Public ReadOnly Property GainControl() As ExifTag
        Get
            Dim gainType As String = String.Empty
            Dim o As Object = QueryMetadata("/app1/ifd/exif/subifd:{uint=41991}")
            If o IsNot Nothing Then
                'Ver: /app1/ifd/exif/subifd:{uint=41991}
                'Ver:  GainControl
                Dim u As UShort? = CType(o, UShort?)
                If Not u Is Nothing Then
                    Select Case u.Value
                        Case 1
                            gainType = "Low gain up"
                        Case 2
                            gainType = "High gain up"
                        Case 3
                            gainType = "Low gain down"
                        Case 4
                            gainType = "High gain down"
                        Case Else
                            gainType = "Desconocido"
                    End Select
                Else
                    gainType = "Unknown"
                End If
                Return New ExifTag(41991, "Exif.Photo.GainControl", "Tipo de captura de escena", gainType)
            End If
            Return ExifTag.Empty
        End Get
    End Property

    ''' <summary>
    ''' This is the only tag getter that never returns ExifTag.Empty. The tag is built up front with
    ''' "(Sin valor)", and its Value is overwritten only when the query finds something. Callers
    ''' that filter out Empty tags will therefore always see a Contrast entry.
    ''' </summary>
    Public ReadOnly Property Contrast() As ExifTag
        Get
            Dim contraste As String = "(Sin valor)"
            Dim xTag As New ExifTag(41992, "Exif.Photo.Contrast", "Contraste", contraste)
            Dim o As Object = QueryMetadata("/app1/ifd/exif/subifd:{uint=41992}")
            If o IsNot Nothing Then
                'Ver: /app1/ifd/exif/subifd:{uint=41992}
                'Ver:  Contrast
                Dim u As UShort? = CType(o, UShort?)
                If Not u Is Nothing Then
                    Select Case u.Value
                        Case 0
                            contraste = "Normal"
                        Case 1
                            contraste = "Bajo"
                        Case 2
                            contraste = "Alto"
                        Case Else
                            contraste = "Desconocido"
                    End Select
                Else
                    contraste = "Unknown"
                End If
                ' This relies on ExifTag.Value being writable. When the tag is missing, the
                ' placeholder text set above stays in place.
                xTag.Value = contraste
            End If

            Return xTag
        End Get
    End Property

    ''' <summary>
    ''' Uses the same three-code scheme as Contrast (0 normal, 1 low, 2 high), but an absent tag
    ''' gives Empty here.
    ''' </summary>
    Public ReadOnly Property Saturation() As ExifTag
        Get
            Dim saturacion As String = String.Empty
            Dim o As Object = QueryMetadata("/app1/ifd/exif/subifd:{uint=41993}")
            If o IsNot Nothing Then
                'Ver: /app1/ifd/exif/subifd:{uint=41993}
                'Ver:  Saturation
                Dim u As UShort? = CType(o, UShort?)
                If Not u Is Nothing Then
                    Select Case u.Value
                        Case 0
                            saturacion = "Normal"
                        Case 1
                            saturacion = "Bajo"
                        Case 2
                            saturacion = "Alto"
                        Case Else
                            saturacion = "Desconocido"
                    End Select
                Else
                    saturacion = "Unknown"
                End If
                Return New ExifTag(41993, "Exif.Photo.Saturation", "Saturación", saturacion)
            End If
            Return ExifTag.Empty
        End Get
    End Property

    ''' <summary>
    ''' Also uses a 0/1/2 scheme, with 1 as "Suave" and 2 as "Duro". An absent tag gives Empty as
    ''' usual.
    ''' </summary>
    Public ReadOnly Property Sharpness() As ExifTag
        Get
            Dim nitidez As String = String.Empty
            Dim o As Object = QueryMetadata("/app1/ifd/exif/subifd:{uint=41994}")
            If o IsNot Nothing Then
                'Ver: /app1/ifd/exif/subifd:{uint=41994}
                'Ver:  Sharpness
                Dim u As UShort? = CType(o, UShort?)
                If Not u Is Nothing Then
                    Select Case u.Value
                        Case 0
                            nitidez = "Normal"
                        Case 1
                            nitidez = "Suave"
                        Case 2
                            nitidez = "Duro"
                        Case Else
                            nitidez = "Desconocido"
                    End Select
                Else
                    nitidez = "Unknown"
                End If
                Return New ExifTag(41994, "Exif.Photo.Sharpness", "Nitidez", nitidez)
            End If
            Return ExifTag.Empty
        End Get
    End Property

    ''' <summary>
    ''' Code 0 and any unlisted code both read "Desconocido". Only 1 to 3 get a distinct label.
    ''' </summary>
    Public ReadOnly Property SubjectDistanceRange() As ExifTag
        Get
            Dim rangoDistancia As String = String.Empty
            Dim o As Object = QueryMetadata("/app1/ifd/exif/subifd:{uint=41996}")
            If o IsNot Nothing Then
                'Ver: /app1/ifd/exif/subifd:{uint=41996}
                'Ver:  SubjectDistanceRange
                Dim u As UShort? = CType(o, UShort?)
                If Not u Is Nothing Then
                    Select Case u.Value
                        Case 0
                            rangoDistancia = "Desconocido"
                        Case 1
                            rangoDistancia = "Macro"
                        Case 2
                            rangoDistancia = "Cerrar"
                        Case 3
                            rangoDistancia = "Distante"
                        Case Else
                            rangoDistancia = "Desconocido"
                    End Select
                Else
                    rangoDistancia = "Unknown"
                End If
                Return New ExifTag(41996, "Exif.Photo.SubjectDistanceRange", "Rango de distancia al objeto", rangoDistancia)
            End If
            Return ExifTag.Empty
        End Get
    End Property

    ''' <summary>
    ''' Unlike the other camera values, tag 50735 is queried under /app1/ifd/exif without /subifd.
    ''' The text is returned as read.
    ''' </summary>
    Public ReadOnly Property CameraSerialNumber() As ExifTag
        Get
            Dim o As Object = QueryMetadata("/app1/ifd/exif:{uint=50735}")
            If o IsNot Nothing Then
                Return New ExifTag(50735, "Exif.Image.CameraSerialNumber", "Número de serie (del cuerpo) de la cámara", CStr(o))
            End If
            Return ExifTag.Empty
        End Get
    End Property

    ''' <summary>
    ''' Uses the same UInteger-or-Convert.ToUInt32 handling as Width, so a stored 16-bit or 32-bit
    ''' number prints as plain digits.
    ''' </summary>
    Public ReadOnly Property ImageNumber() As ExifTag
        Get
            Dim uIntFile As UInteger?
            Dim o As Object = QueryMetadata("/app1/ifd/exif/subifd:{uint=37393}")
            If o IsNot Nothing Then
                'Ver:  /app1/ifd/exif/subifd:{uint=37393}
                'Ver:  ImageNumber
                If o.GetType() Is GetType(UInteger) Then
                    uIntFile = CType(o, UInteger?)
                Else
                    uIntFile = Convert.ToUInt32(o)
                End If
                Return New ExifTag(37393, "Exif.Image.ImageNumber", "Número asignado a la imagen", Convert.ToString(uIntFile))
            End If
            Return ExifTag.Empty
        End Get
    End Property

    ''' <summary>
    ''' Tag 315 is stored under the key Exif.Image.Artista. The same CStr conversion rules apply as
    ''' for the other text getters.
    ''' </summary>
    Public ReadOnly Property Artista() As ExifTag
        Get
            Dim o As Object = QueryMetadata("/app1/ifd/exif:{uint=315}")
            If o IsNot Nothing Then
                Return New ExifTag(315, "Exif.Image.Artista", "Fotógrafo", CStr(o))
            End If
            Return ExifTag.Empty
        End Get
    End Property

    ''' <summary>
    ''' Whatever GetQuery returns for tag 37510 goes through CStr. If that value is not a type VB
    ''' can turn into text, the getter throws instead of returning Empty.
    ''' </summary>
    Public ReadOnly Property Comment() As ExifTag
        Get
            'Ver:  Problemas con Aplicación: Xiaomi Mi 10 Lite 5G Image Metadata Viewer
            Dim o As Object = QueryMetadata("/app1/ifd/exif/subifd:{uint=37510}")
            If o IsNot Nothing Then
                'Ver:  UserComment
                Return New ExifTag(37510, "Exif.Photo.UserComment", "Comentario", CStr(o))
            End If
            Return ExifTag.Empty

        End Get
    End Property


#Region "IDisposable Support"
#Region "Declaración de Propiedades"

    ''' <summary>
    ''' Guards Dispose so its body runs only once. IsDisposed exposes the flag.
    ''' </summary>
    Private _disposedValue As Boolean
#End Region

    ''' <summary>
    ''' Becomes True on the first Dispose call. The tag getters never check it; after disposal they
    ''' throw because _metadatos is Nothing.
    ''' </summary>
    Public ReadOnly Property IsDisposed As Boolean
        Get
            Return _disposedValue
        End Get
    End Property

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' Setting the flag first makes repeated Dispose calls do nothing. The only thing released
        ' is the managed metadata reference, which is why nothing is done when disposing is False.
        If Not _disposedValue Then
            _disposedValue = True
            If disposing Then
                If _metadatos IsNot Nothing Then _metadatos = Nothing
            End If
        End If
    End Sub

    ''' <summary>
    ''' This is the public entry point: it calls the overridable core with True and then suppresses
    ''' finalization, which only has an effect if a derived class adds a finalizer.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        ' No cambie este código. Coloque el código de limpieza en el Dispose(disposing As Boolean).
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

#End Region

End Class
