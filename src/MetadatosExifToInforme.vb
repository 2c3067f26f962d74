' Wraps one MetadatosExif object and turns its property values into plain-text reports. The
' instance is built by the protected parameterless constructor, by CreateNew or Empty (no metadata
' yet), or by Create or the one-argument constructor, and Reset clears it again. ToInforme prints
' a flat list of properties in a 30-character label column. ToInformeDos prints headed groups in a
' 33-character column, writes a "(Sin calcular)" placeholder for entries not taken from the
' metadata, and then appends a further flat 30-column list. Both methods read MetadatosExif
' directly, so it must be assigned before either is called.
Imports System.Globalization
Imports System.IO
Imports System.Reflection

Public Class MetadatosExifToInforme
#Region "Propiedades"
    ''' <summary>
    ''' The only state of the class; both report methods dereference it with no null check, so
    ''' calling them after CreateNew, Empty or Reset without assigning it raises a
    ''' NullReferenceException.
    ''' </summary>
    Public Property MetadatosExif As MetadatosExif

#End Region

#Region "Constructores"
    ''' <summary>
    ''' Protected, so code outside this class and its subclasses must use the factories or the
    ''' one-argument constructor; MetadatosExif stays Nothing here.
    ''' </summary>
    Protected Sub New()

    End Sub

    ''' <summary>
    ''' Returns an instance whose MetadatosExif is Nothing; the caller must assign it before asking
    ''' for a report.
    ''' </summary>
    Public Shared Function CreateNew() As MetadatosExifToInforme
        Return New MetadatosExifToInforme()
    End Function

    ''' <summary>
    ''' Create New Instace Only Key
    ''' </summary>
    ''' <param name="paramMetadatosExif">Metadatos EXIF del objeto</param>
    ''' <remarks></remarks>
    Public Shared Function Create(ByVal paramMetadatosExif As MetadatosExif) As MetadatosExifToInforme

        ' The object initializer runs after the protected constructor, so Create(x) yields the
        ' same state as New(x).
        Return New MetadatosExifToInforme() With {
            .MetadatosExif = paramMetadatosExif}
    End Function

    ''' <summary>
    ''' Public counterpart of Create, for callers that prefer New over the factory.
    ''' </summary>
    Public Sub New(ByVal paramMetadatosExif As MetadatosExif)
        ' Runs the parameterless constructor of this class first, so anything it sets up is in
        ' place before the property is assigned.
        MyClass.New

        ' Stores the reference as given, with no null check.
        Me.MetadatosExif = paramMetadatosExif
    End Sub

    ''' <summary>
    ''' Drops the reference to the metadata, leaving the instance in the same state CreateNew
    ''' produces; the MetadatosExif object itself is not changed.
    ''' </summary>
    Public Sub Reset()
        MetadatosExif = Nothing
    End Sub

    ''' <summary>
    ''' Same result as CreateNew; both give an instance with no metadata.
    ''' </summary>
    Public Shared Function Empty() As MetadatosExifToInforme
        Return CreateNew()
    End Function

#End Region

    ''' <summary>
    ''' Friend, so only code in the same assembly can call it; builds a header and then one line per
    ''' property in a fixed order.
    ''' </summary>
    Friend Function ToInforme() As String

        ' The writer is built with CurrentCulture, so dates and numbers passed as arguments are
        ' formatted by the current thread culture and the same image can give different text on
        ' differently configured machines; Using disposes the writer after ToString has produced
        ' the result.
        Using sw As StringWriter = New StringWriter(CultureInfo.CurrentCulture)

            sw.WriteLine("----")
            ' GetCurrentMethod().DeclaringType is the class that declares this method, so the
            ' header reads "Clase [MetadatosExifToInforme]" even when the call is made on a
            ' derived instance.
            sw.WriteLine("Clase [{0}]", MethodBase.GetCurrentMethod().DeclaringType.Name)
            ' imprime en el informe las propiedades
            sw.WriteLine("Datos de esta clase")
            ' A line holding one space separates the header from the data block.
            sw.WriteLine(" ")
            ' ----------------------------------------------------------------------
            ' ini ---
            sw.WriteLine("----")
            ' Dashed rule that marks the start of the property list.
            sw.WriteLine("------------------------------------")
            ' "{0,-30}" pads the label with spaces on the right to 30 characters, so values line
            ' up; " - Aperture Value      " is 23 characters and gets 7 spaces. A value of Nothing
            ' is written as an empty string, giving "[]".
            sw.WriteLine("{0,-30}: [{1}]", " - Aperture Value      ", Me.MetadatosExif.ApertureValue)
            sw.WriteLine("{0,-30}: [{1}]", " - Brightness Value    ", Me.MetadatosExif.BrightnessValue)
            sw.WriteLine("{0,-30}: [{1}]", " - ColorSpace          ", Me.MetadatosExif.ColorSpace)
            sw.WriteLine("{0,-30}: [{1}]", " - Contrast            ", Me.MetadatosExif.Contrast)
            sw.WriteLine("{0,-30}: [{1}]", " - Copyright           ", Me.MetadatosExif.Copyright)
            sw.WriteLine("{0,-30}: [{1}]", " - CreateDate          ", Me.MetadatosExif.CreateDate)
            sw.WriteLine("{0,-30}: [{1}]", " - CreationSoftware    ", Me.MetadatosExif.CreationSoftware)
            sw.WriteLine("{0,-30}: [{1}]", " - CustomRendered      ", Me.MetadatosExif.CustomRendered)
            ' At 25 characters this label is still shorter than the width; a label longer than 30
            ' would not be cut, it would only push its value out of line.
            sw.WriteLine("{0,-30}: [{1}]", " - DateTimeImageCreation ", Me.MetadatosExif.DateTimeImageCreation)
            sw.WriteLine("{0,-30}: [{1}]", " - DateTimeOriginal    ", Me.MetadatosExif.DateTimeOriginal)
            sw.WriteLine("{0,-30}: [{1}]", " - DigitalZoomRatio    ", Me.MetadatosExif.DigitalZoomRatio)
            sw.WriteLine("{0,-30}: [{1}]", " - DocumentName        ", Me.MetadatosExif.DocumentName)
            sw.WriteLine("{0,-30}: [{1}]", " - EquipoFabricante    ", Me.MetadatosExif.EquipoFabricante)
            sw.WriteLine("{0,-30}: [{1}]", " - EquipoModelo        ", Me.MetadatosExif.EquipoModelo)
            sw.WriteLine("{0,-30}: [{1}]", " - ExposureBiasValue   ", Me.MetadatosExif.ExposureBiasValue)
            sw.WriteLine("{0,-30}: [{1}]", " - ExposureMode        ", Me.MetadatosExif.ExposureMode)
            sw.WriteLine("{0,-30}: [{1}]", " - ExposureProgram     ", Me.MetadatosExif.ExposureProgram)
            sw.WriteLine("{0,-30}: [{1}]", " - ExposureTime        ", Me.MetadatosExif.ExposureTime)
            sw.WriteLine("{0,-30}: [{1}]", " - FileSource          ", Me.MetadatosExif.FileSource)
            sw.WriteLine("{0,-30}: [{1}]", " - Flash               ", Me.MetadatosExif.Flash)
            sw.WriteLine("{0,-30}: [{1}]", " - FNumber             ", Me.MetadatosExif.FNumber)
            sw.WriteLine("{0,-30}: [{1}]", " - FocalLength         ", Me.MetadatosExif.FocalLength)
            ' The longest label in this list, 28 characters, so it still receives 2 spaces of
            ' padding.
            sw.WriteLine("{0,-30}: [{1}]", " - FocalPlaneResolutionUnit ", Me.MetadatosExif.FocalPlaneResolutionUnit)
            sw.WriteLine("{0,-30}: [{1}]", " - GainControl         ", Me.MetadatosExif.GainControl)
            sw.WriteLine("{0,-30}: [{1}]", " - Height              ", Me.MetadatosExif.Height)
            sw.WriteLine("{0,-30}: [{1}]", " - HorizontalResolution", Me.MetadatosExif.HorizontalResolution)
            sw.WriteLine("{0,-30}: [{1}]", " - ImageDescription    ", Me.MetadatosExif.ImageDescription)
            sw.WriteLine("{0,-30}: [{1}]", " - IsoSpeed            ", Me.MetadatosExif.IsoSpeed)
            sw.WriteLine("{0,-30}: [{1}]", " - LightSource         ", Me.MetadatosExif.LightSource)
            sw.WriteLine("{0,-30}: [{1}]", " - MeteringMode        ", Me.MetadatosExif.MeteringMode)
            sw.WriteLine("{0,-30}: [{1}]", " - MinApertureValue    ", Me.MetadatosExif.MinApertureValue)
            ' The label has an accent while the property it reads is named Orientacion.
            sw.WriteLine("{0,-30}: [{1}]", " - Orientación         ", Me.MetadatosExif.Orientacion)
            sw.WriteLine("{0,-30}: [{1}]", " - ResolutionUnit      ", Me.MetadatosExif.ResolutionUnit)
            sw.WriteLine("{0,-30}: [{1}]", " - Saturation          ", Me.MetadatosExif.Saturation)
            sw.WriteLine("{0,-30}: [{1}]", " - SceneCaptureType    ", Me.MetadatosExif.SceneCaptureType)
            sw.WriteLine("{0,-30}: [{1}]", " - SensingMethod       ", Me.MetadatosExif.SensingMethod)
            sw.WriteLine("{0,-30}: [{1}]", " - Sharpness           ", Me.MetadatosExif.Sharpness)
            sw.WriteLine("{0,-30}: [{1}]", " - ShutterSpeedValue   ", Me.MetadatosExif.ShutterSpeedValue)
            sw.WriteLine("{0,-30}: [{1}]", " - SubjectDistance     ", Me.MetadatosExif.SubjectDistance)
            sw.WriteLine("{0,-30}: [{1}]", " - SubjectDistanceRange", Me.MetadatosExif.SubjectDistanceRange)
            sw.WriteLine("{0,-30}: [{1}]", " - VerticalResolution  ", Me.MetadatosExif.VerticalResolution)
            sw.WriteLine("{0,-30}: [{1}]", " - WhiteBalance        ", Me.MetadatosExif.WhiteBalance)
            sw.WriteLine("{0,-30}: [{1}]", " - Width               ", Me.MetadatosExif.Width)
            sw.WriteLine("{0,-30}: [{1}]", " - CameraSerialNumber  ", Me.MetadatosExif.CameraSerialNumber)
            sw.WriteLine("{0,-30}: [{1}]", " - ImageNumber         ", Me.MetadatosExif.ImageNumber)
            sw.WriteLine("{0,-30}: [{1}]", " - Artista             ", Me.MetadatosExif.Artista)
            ' The label says "Comentario" but the value comes from the Comment property.
            sw.WriteLine("{0,-30}: [{1}]", " - Comentario          ", Me.MetadatosExif.Comment)
            ' The text is then read back from the writer with ToString.
            sw.Flush()
            ' fin ---
            ' ----------------------------------------------------------------------
            ' vuelca el contenido
            Return sw.ToString()
        End Using

    End Function

    ''' <summary>
    ''' Friend, like ToInforme; writes the values in named groups, most entries being placeholders,
    ''' then appends a raw property list.
    ''' </summary>
    Friend Function ToInformeDos() As String

        ' Printed in place of a value for every entry that does not read from MetadatosExif.
        Dim nc As String = "(Sin calcular)"

        ' Three characters wider than ToInforme, because labels such as " - Apertura diafragma (F
        ' number)" are 32 characters long and still get 1 space of padding; longer labels are not
        ' truncated.
        Dim formato As String = "{0,-33}: [{1}]"

        ' Culture handling and disposal are the same as in ToInforme.
        Using sw As StringWriter = New StringWriter(CultureInfo.CurrentCulture)

            sw.WriteLine("----")
            ' Same header line as ToInforme, built from the declaring type's name.
            sw.WriteLine("Clase [{0}]", MethodBase.GetCurrentMethod().DeclaringType.Name)
            ' imprime en el informe las propiedades
            sw.WriteLine("Datos de esta clase")
            ' A single-space line separates the header from the data that follows.
            sw.WriteLine(" ")
            ' ----------------------------------------------------------------------
            ' ini ---
            sw.WriteLine("----")
            ' Dashed rule after which the grouped sections begin.
            sw.WriteLine("------------------------------------")
            ' Creadas X columnas de sepaarción
            sw.WriteLine(" ")
            ' primer grupo
            sw.WriteLine("Descripción ------")
            ' columna 1
            sw.WriteLine(formato, " - Descripción  ", nc)
            ' columna 2
            sw.WriteLine(formato, " - Asunto       ", nc)
            ' columna 3
            sw.WriteLine(formato, " - Clasificación", nc)
            ' columna 4
            sw.WriteLine(formato, " - Etiquetas    ", nc)
            ' columna 5
            sw.WriteLine(formato, " - Comentarios  ", nc)
            ' Creadas X columnas de sepaarción
            sw.WriteLine(" ")
            ' segundo grupo
            sw.WriteLine("Origen ------")
            ' columna 1
            sw.WriteLine(formato, " - Autores             ", Me.MetadatosExif.Artista)
            ' columna 2
            sw.WriteLine(formato, " - Fecha de captura    ", Me.MetadatosExif.CreateDate)
            ' columna 3
            sw.WriteLine(formato, " - Nombre del programa ", Me.MetadatosExif.CreationSoftware)
            'columna 4
            sw.WriteLine(formato, " - fecha de adquisición", Me.MetadatosExif.DateTimeImageCreation)
            'columna 5
            sw.WriteLine(formato, " - copyright           ", Me.MetadatosExif.Copyright)
            ' Creadas X columnas de sepaarción
            sw.WriteLine(" ")
            ' 5 grupo
            sw.WriteLine("Imagen ------")
            'columna 1
            sw.WriteLine(formato, " - Id imagen                 ", nc)
            ' columna 2
            sw.WriteLine(formato, " - Dimensiones               ", nc)
            ' columna 3
            sw.WriteLine(formato, " - Ancho                     ", nc)
            ' columna 4
            sw.WriteLine(formato, " - Alto                      ", nc)
            ' columna 5
            sw.WriteLine(formato, " - Resolución horizontal     ", nc)
            ' columna 6
            sw.WriteLine(formato, " - Resolución vertical       ", nc)
            ' columna 7
            sw.WriteLine(formato, " - Profundidad en Bits       ", nc)
            ' columna 8
            sw.WriteLine(formato, " - Compresión                ", nc)
            ' columna 9
            sw.WriteLine(formato, " - Unidad de resolución      ", nc)
            ' columna 10
            sw.WriteLine(formato, " - Representación del color  ", nc)
            ' columna 11
            sw.WriteLine(formato, " - Bits comprimidos por pixel", nc)
            ' Creadas X columnas de sepaarción
            sw.WriteLine(" ")
            ' 6 grupo
            sw.WriteLine("Cámara ------")
            ' columna 1
            sw.WriteLine(formato, " - Fabricante de la cámara      ", Me.MetadatosExif.EquipoFabricante)
            ' columna 2
            sw.WriteLine(formato, " - Modelo de la cámara          ", Me.MetadatosExif.EquipoModelo)
            ' columna 3
            sw.WriteLine(formato, " - Apertura diafragma (F number)", Me.MetadatosExif.FNumber)
            ' columna 3
            sw.WriteLine(formato, " X Aperture Value      ", Me.MetadatosExif.ApertureValue)
            ' columna 6
            sw.WriteLine(formato, " - Tiempo de exposición         ", Me.MetadatosExif.ExposureTime)
            ' columna 7
            sw.WriteLine(formato, " X ExposureTime        ", Me.MetadatosExif.ExposureTime)
            ' columna 8
            sw.WriteLine(formato, " - Velocidad ISO                ", nc)
            ' columna 9
            sw.WriteLine(formato, " - Compensación de la exposición", Me.MetadatosExif.ExposureBiasValue)
            ' columna 10
            sw.WriteLine(formato, " - Distancia focal              ", nc)
            ' columna 11
            sw.WriteLine(formato, " - Apertura maxima              ", nc)
            'columna 10
            sw.WriteLine(formato, " - Modo de medición             ", nc)
            'columna 10
            sw.WriteLine(formato, " - Modo de Flash                ", nc)
            ' columna 11 (las columnas 12. 13, 14 datos de la AutoRotación)
            sw.WriteLine(formato, " - Longitud focal               ", nc)
            ' CreadX columnas de separación
            sw.WriteLine(" ")
            ' 7 grupo
            sw.WriteLine("Fotografía avanzada ------")
            'columna 1
            sw.WriteLine(formato, " - Creador del objetivo        ", nc)
            'columna 2
            sw.WriteLine(formato, " - Modelo del objetivo         ", nc)
            'columna 3
            sw.WriteLine(formato, " - Creador del Flash           ", nc)
            ' columna 4
            sw.WriteLine(formato, " - Modelo del Flash            ", nc)
            ' columna 5
            sw.WriteLine(formato, " - Numero de serie de la cámara", Me.MetadatosExif.CameraSerialNumber)
            ' columna 6
            sw.WriteLine(formato, " - Contraste                   ", Me.MetadatosExif.Contrast)
            ' columna 7
            sw.WriteLine(formato, " - Brillo                      ", Me.MetadatosExif.BrightnessValue)
            ' columna 8
            sw.WriteLine(formato, " - Fuente de luz               ", nc)
            ' columna 9
            sw.WriteLine(formato, " - Programación de exposición  ", nc)
            ' columna 10
            sw.WriteLine(formato, " - Saturación                  ", nc)
            ' columna 11
            sw.WriteLine(formato, " - Nitidez                     ", nc)
            ' Placeholder entry, as in the lines above it.
            sw.WriteLine(formato, " - Balance de blancos          ", nc)
            ' Placeholder entry; no property is read for it.
            sw.WriteLine(formato, " - Interpretación fotométrica  ", nc)
            ' Always prints the literal text "EXIF(230)", whatever the metadata holds.
            sw.WriteLine(formato, " - Version                     ", "EXIF(230)")
            ' Creadas X columnas de sepaarción
            sw.WriteLine(" ")
            ' datos del archivo
            sw.WriteLine("Archivo ------")
            ' columna 1
            sw.WriteLine(formato, " - Nombre                ", nc)
            ' columna 2
            sw.WriteLine(formato, " - Tipo de elemento      ", nc)
            ' columna 3
            sw.WriteLine(formato, " - Ruta de la carpeta    ", nc)
            ' columna 4
            sw.WriteLine(formato, " - Fecha de creación     ", nc)
            'columna 5
            sw.WriteLine(formato, " - Fecha de modificación ", nc)
            ' columna 6
            sw.WriteLine(formato, " - Fecha de ultimo acceso", nc)
            ' columna 7
            sw.WriteLine(formato, " - Tamaño                ", nc)
            ' columna 8
            sw.WriteLine(formato, " - Atributos             ", nc)
            ' columna 10
            sw.WriteLine(formato, " - Estado sin conexión   ", nc)
            ' columna 11
            sw.WriteLine(formato, " - Compartido con        ", nc)
            ' columna 12
            sw.WriteLine(formato, " - Propietario           ", nc)
            ' columna 13
            sw.WriteLine(formato, " - Equipo                ", nc)
            ' This list follows the last Archivo entry with no heading, and it goes back to the
            ' 30-character width, so its values align in a different column from the 33-wide
            ' groups above.
            sw.WriteLine("{0,-30}: [{1}]", " - ColorSpace          ", Me.MetadatosExif.ColorSpace)

            ' These lines print raw property values, including Flash, FocalLength, IsoSpeed,
            ' Saturation and WhiteBalance, whose entries in the groups above show the placeholder
            ' instead.
            sw.WriteLine("{0,-30}: [{1}]", " - CustomRendered      ", Me.MetadatosExif.CustomRendered)


            ' DateTimeOriginal appears only here; the Origen group prints CreateDate and
            ' DateTimeImageCreation.
            sw.WriteLine("{0,-30}: [{1}]", " - DateTimeOriginal    ", Me.MetadatosExif.DateTimeOriginal)
            sw.WriteLine("{0,-30}: [{1}]", " - DigitalZoomRatio    ", Me.MetadatosExif.DigitalZoomRatio)
            sw.WriteLine("{0,-30}: [{1}]", " - DocumentName        ", Me.MetadatosExif.DocumentName)
            sw.WriteLine("{0,-30}: [{1}]", " - ExposureMode        ", Me.MetadatosExif.ExposureMode)
            sw.WriteLine("{0,-30}: [{1}]", " - FileSource          ", Me.MetadatosExif.FileSource)
            sw.WriteLine("{0,-30}: [{1}]", " - Flash               ", Me.MetadatosExif.Flash)
            ' The actual FocalLength value, while both focal entries in the Cámara group show the
            ' placeholder.
            sw.WriteLine("{0,-30}: [{1}]", " - FocalLength         ", Me.MetadatosExif.FocalLength)

            sw.WriteLine("{0,-30}: [{1}]", " - FocalPlaneResolutionUnit ", Me.MetadatosExif.FocalPlaneResolutionUnit)
            sw.WriteLine("{0,-30}: [{1}]", " - GainControl         ", Me.MetadatosExif.GainControl)
            sw.WriteLine("{0,-30}: [{1}]", " - Height              ", Me.MetadatosExif.Height)
            ' HorizontalResolution and VerticalResolution give the raw values that the Imagen
            ' group leaves as placeholders.
            sw.WriteLine("{0,-30}: [{1}]", " - HorizontalResolution", Me.MetadatosExif.HorizontalResolution)


            sw.WriteLine("{0,-30}: [{1}]", " - ImageDescription    ", Me.MetadatosExif.ImageDescription)
            ' The actual ISO value for the "Velocidad ISO" placeholder in the Cámara group.
            sw.WriteLine("{0,-30}: [{1}]", " - IsoSpeed            ", Me.MetadatosExif.IsoSpeed)
            sw.WriteLine("{0,-30}: [{1}]", " - LightSource         ", Me.MetadatosExif.LightSource)
            sw.WriteLine("{0,-30}: [{1}]", " - MeteringMode        ", Me.MetadatosExif.MeteringMode)
            sw.WriteLine("{0,-30}: [{1}]", " - MinApertureValue    ", Me.MetadatosExif.MinApertureValue)
            ' The label is accented; the property read is Orientacion.
            sw.WriteLine("{0,-30}: [{1}]", " - Orientación         ", Me.MetadatosExif.Orientacion)
            sw.WriteLine("{0,-30}: [{1}]", " - ResolutionUnit      ", Me.MetadatosExif.ResolutionUnit)
            sw.WriteLine("{0,-30}: [{1}]", " - Saturation          ", Me.MetadatosExif.Saturation)
            sw.WriteLine("{0,-30}: [{1}]", " - SceneCaptureType    ", Me.MetadatosExif.SceneCaptureType)

            sw.WriteLine("{0,-30}: [{1}]", " - SensingMethod       ", Me.MetadatosExif.SensingMethod)
            sw.WriteLine("{0,-30}: [{1}]", " - Sharpness           ", Me.MetadatosExif.Sharpness)
            sw.WriteLine("{0,-30}: [{1}]", " - ShutterSpeedValue   ", Me.MetadatosExif.ShutterSpeedValue)
            sw.WriteLine("{0,-30}: [{1}]", " - SubjectDistance     ", Me.MetadatosExif.SubjectDistance)
            sw.WriteLine("{0,-30}: [{1}]", " - SubjectDistanceRange", Me.MetadatosExif.SubjectDistanceRange)
            sw.WriteLine("{0,-30}: [{1}]", " - VerticalResolution  ", Me.MetadatosExif.VerticalResolution)
            sw.WriteLine("{0,-30}: [{1}]", " - WhiteBalance        ", Me.MetadatosExif.WhiteBalance)
            ' Width and Height here are the only size values in this report, since "Ancho" and
            ' "Alto" above are placeholders.
            sw.WriteLine("{0,-30}: [{1}]", " - Width               ", Me.MetadatosExif.Width)
            sw.WriteLine("{0,-30}: [{1}]", " - ImageNumber         ", Me.MetadatosExif.ImageNumber)
            ' Same Comment property that ToInforme prints under the same label.
            sw.WriteLine("{0,-30}: [{1}]", " - Comentario          ", Me.MetadatosExif.Comment)
            ' After this the accumulated text is returned through ToString.
            sw.Flush()
            ' fin ---
            ' ----------------------------------------------------------------------
            ' vuelca el contenido
            Return sw.ToString()
        End Using


    End Function
End Class
