Namespace LayerModelo
''' <summary>
''' Enumeración de las opciones por las que se puede ordenar las imágenes
''' </summary>
Public Enum OrdenarFotosPorE
    ''' <summary>
    ''' Every value is a distinct power of two, so options can be combined with Or and tested with
    ''' And. None (0) is the empty set.
    ''' </summary>
    None = 0
    SoloElNombre = 1
    Extension = 2
    NombreCompleto = 4
    FechaCreacionFichero = 8
    ExifDistanciaFocal = 16
    ExifEquipoFabricante = 32
    ExifEquipoModelo = 64
    ExifFechaTomaImagen = 128
    ExifTiempoExposicion = 256
    ExifValorAperturaDiafragmaFNumber = 512
    ExifVelocidadISO = 1024
    ExifHeight = 2048
    ExifWidth = 4096
    TamañoImagen = 8192
End Enum
End Namespace
